// Stand-in for the DevExpress LookUpEdit: a real Windows Forms drop-down whose rows come from
// Properties.DataSource (any enumerable, such as a Dictionary), shown by DisplayMember. EditValue is
// the ValueMember of the chosen row, or null while none is chosen.
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors
{
    public class LookUpEdit : ComboBox
    {
        public LookUpEdit()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            Properties = new LookUpEditProperties(this);
        }

        public LookUpEditProperties Properties { get; }

        /// <summary>
        /// EditValue is read-only here and gives null while no row is chosen. In DevExpress it can
        /// also be set, which chooses the row with that value.
        /// </summary>
        public object EditValue => SelectedIndex < 0 ? null : SelectedValue;

        internal void Bind()
        {
            if (Properties.Initialising) return;
            DataSource = null;
            if (Properties.DataSource == null) return;
            DisplayMember = Properties.DisplayMember ?? "";
            ValueMember = Properties.ValueMember ?? "";
            DataSource = Properties.DataSource.Cast<object>().ToList();
            SelectedIndex = -1;
        }
    }

    public class LookUpEditProperties : ISupportInitialize
    {
        readonly LookUpEdit owner;
        IEnumerable dataSource;
        string valueMember, displayMember;

        internal LookUpEditProperties(LookUpEdit owner)
        {
            this.owner = owner;
        }

        internal bool Initialising { get; private set; }

        /// <summary>
        /// Buttons added here are kept but never drawn. DevExpress shows each of them on the
        /// editor.
        /// </summary>
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();

        public IEnumerable DataSource
        {
            get => dataSource;
            set { dataSource = value; owner.Bind(); }
        }

        public string ValueMember
        {
            get => valueMember;
            set { valueMember = value; owner.Bind(); }
        }

        public string DisplayMember
        {
            get => displayMember;
            set { displayMember = value; owner.Bind(); }
        }

        public void BeginInit() => Initialising = true;

        public void EndInit()
        {
            Initialising = false;
            owner.Bind();
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines
    {
        Combo,
    }

    public class EditorButton
    {
        public EditorButton(ButtonPredefines kind)
        {
            Kind = kind;
        }

        public ButtonPredefines Kind { get; }
    }

    public class EditorButtonCollection : List<EditorButton>
    {
    }
}
