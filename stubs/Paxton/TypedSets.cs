// Stand-in for the Paxton Net2 OEM client library: the typed data sets that ViewCardsSet and
// ViewEvents return.
using System;
using System.Collections;
using System.Data;

namespace Paxton.Net2.OemClientLibrary
{
    public class CardsSet : DataSet
    {
        public CardsSet()
        {
            Tables.Add(new CardDataTable());
        }

        public CardDataTable Card => (CardDataTable)Tables["Card"];

        public class CardDataTable : DataTable
        {
            public CardDataTable() : base("Card")
            {
                Columns.Add("CardNo", typeof(int));
                Columns.Add("CardTypeId", typeof(int));
                Columns.Add("UserId", typeof(int));
                Columns.Add("LostCard", typeof(bool));
            }

            protected override Type GetRowType() => typeof(CardRow);
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new CardRow(builder);
        }

        public class CardRow : DataRow
        {
            internal CardRow(DataRowBuilder builder) : base(builder) { }

            public int CardNo => (int)this["CardNo"];
            public int UserId => (int)this["UserId"];
            public bool LostCard
            {
                get => (bool)this["LostCard"];
                set => this["LostCard"] = value;
            }
        }
    }

    public class EventsSet : DataSet
    {
        public EventsSet()
        {
            Tables.Add(new EventDataTable());
        }

        public EventDataTable Event => (EventDataTable)Tables["Event"];

        public class EventDataTable : DataTable, IEnumerable
        {
            public EventDataTable() : base("Event")
            {
                foreach (DataColumn column in Net2Server.Data.Tables["Events"].Columns)
                    Columns.Add(column.ColumnName, column.DataType);
            }

            protected override Type GetRowType() => typeof(EventRow);
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new EventRow(builder);
            public IEnumerator GetEnumerator() => Rows.GetEnumerator();
        }

        public class EventRow : DataRow
        {
            internal EventRow(DataRowBuilder builder) : base(builder) { }

            T Get<T>(string column)
            {
                if (IsNull(column)) throw new StrongTypingException("The value for column '" + column + "' is DBNull.");
                return (T)this[column];
            }

            public int EventID => Get<int>("EventID");
            public DateTime EventDateTime => Get<DateTime>("EventDateTime");
            public int UserID => Get<int>("UserID");
            public string UserName => Get<string>("UserName");
            public int EventType => Get<int>("EventType");
            public string EventDescription => Get<string>("EventDescription");
            public string EventSubDescription => Get<string>("EventSubDescription");
            public int Address => Get<int>("Address");
            public int SubAddr => Get<int>("SubAddr");
            public string Details => Get<string>("Details");
            public bool IsAddressNull() => IsNull("Address");
            public bool IsSubAddrNull() => IsNull("SubAddr");
            public bool IsDetailsNull() => IsNull("Details");
        }
    }
}
