using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DataCoreApi;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CTestApp.Tests
{
    /// <summary>Runs the program's forms on a UI thread of their own, against NorletraDataCoreAPI and SQL Server
    /// stand-ins on free ports that App.config's settings are pointed at. Records the Debug output and the text of each message box, which
    /// it answers (Yes where it asks, else OK).</summary>
    public sealed class FormHarness : TraceListener
    {
        readonly Thread ui;
        readonly Thread answerer;
        readonly HashSet<Form> answered = new HashSet<Form>();
        Control marshal;
        volatile bool stopping;
        DateTime lastMessageBox;

        /// <summary>The SQL Server stand-in, one for the whole run: OriginalTestDoor reads its connection string once.</summary>
        public static SqlServer.TdsServer Sql { get; } = SqlServer.TdsServer.Start(FreePort());

        public DataCoreApiServer Api { get; }
        public string ApiUrl { get; }
        public List<string> DebugLines { get; } = new List<string>();
        public List<string> Messages { get; } = new List<string>();

        public FormHarness()
        {
            int port = FreePort();
            Api = DataCoreApiServer.Start(port);
            ApiUrl = "http://127.0.0.1:" + port + "/";

            Configure(config =>
            {
                config.AppSettings.Settings.Add("NorletraDataCoreApiUrl", ApiUrl);
                config.AppSettings.Settings.Add("DoorServerOperator", "operator");
                config.AppSettings.Settings.Add("DoorServerPassword", "<password>");
                config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings("NorletraDatabase", "Data Source=127.0.0.1," + Sql.Port + ";Initial Catalog=NorletraV4;User id=sa;Password=<DB_PASSWORD>;"));
                config.ConnectionStrings.ConnectionStrings.Add(new ConnectionStringSettings("InventryDatabase", "Data Source=127.0.0.1," + Sql.Port + ";Initial Catalog=InventryV4;User id=sa;Password=<password>;"));
            });

            Trace.Listeners.Add(this);
            var ready = new ManualResetEventSlim();
            ui = new Thread(() =>
            {
                marshal = new Control();
                marshal.CreateControl();
                var handle = marshal.Handle;
                ready.Set();
                Application.Run();
            }) { IsBackground = true };
            ui.SetApartmentState(ApartmentState.STA);
            ui.Start();
            ready.Wait();
            answerer = new Thread(AnswerMessageBoxes) { IsBackground = true };
            answerer.Start();
        }

        static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        /// <summary>Changes the test host's configuration file, which the program's code reads as its App.config,
        /// and has it read again.</summary>
        public static void Configure(Action<System.Configuration.Configuration> change)
        {
            var file = new ExeConfigurationFileMap { ExeConfigFilename = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile };
            var config = ConfigurationManager.OpenMappedExeConfiguration(file, ConfigurationUserLevel.None);
            config.AppSettings.Settings.Clear();
            config.ConnectionStrings.ConnectionStrings.Clear();
            change(config);
            config.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("appSettings");
            ConfigurationManager.RefreshSection("connectionStrings");
            // Mono keeps the configuration it read first: drop it so that the file is read again.
            var system = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic | BindingFlags.Static)?.GetValue(null);
            system?.GetType().GetField("cfg", BindingFlags.NonPublic | BindingFlags.Instance)?.SetValue(system, null);
        }

        public T Run<T>(Func<T> action) => (T)marshal.Invoke(action);

        public void Run(Action action) => marshal.Invoke(action);

        /// <summary>A private field of a form (its controls and state), read on the UI thread.</summary>
        public T Field<T>(Form form, string name) =>
            Run(() => (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));

        /// <summary>Clicks the button once no message box is open or has been for a moment: an open one (a door
        /// event's, shown from the door server's thread) keeps the form from taking clicks.</summary>
        public void Click(Form form, string button)
        {
            Settle(form);
            Run(() => Field<Button>(form, button).PerformClick());
        }

        /// <summary>Waits until no message box has been open for a moment. Mono disables every form while any message
        /// box is open, whatever its thread, and two that overlap on different threads can leave a form disabled for
        /// good; Windows disables only the box's own thread's windows, so the form is enabled again here.</summary>
        public void Settle(Form form)
        {
            for (var until = DateTime.Now.AddSeconds(5); DateTime.Now < until && (DateTime.Now - lastMessageBox).TotalMilliseconds < 400;)
                Thread.Sleep(20);
            Run(() => form.Enabled = true);
        }

        public void Type(Form form, string textBox, string text) => Run(() => Field<TextBox>(form, textBox).Text = text);

        /// <summary>Calls a private handler of the form, as the designer wires it (keys, for instance).</summary>
        public void Handle(Form form, string handler, params object[] args)
        {
            Settle(form);
            Run(() => form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args));
        }

        public string Text(Form form, string control) => Run(() => Field<Control>(form, control).Text);

        /// <summary>Waits (five seconds at most) for the condition, checked on the UI thread.</summary>
        public bool WaitFor(Func<bool> condition)
        {
            var until = DateTime.Now.AddSeconds(5);
            while (!Run(condition))
            {
                if (DateTime.Now > until) return false;
                Thread.Sleep(50);
            }
            return true;
        }

        public List<string> DebugSince(int count)
        {
            lock (DebugLines) return DebugLines.Skip(count).ToList();
        }

        public int DebugCount { get { lock (DebugLines) return DebugLines.Count; } }

        void AnswerMessageBoxes()
        {
            var text = typeof(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            var buttons = text.DeclaringType.GetField("msgbox_buttons", BindingFlags.NonPublic | BindingFlags.Instance);
            while (!stopping)
            {
                try
                {
                    var boxes = Application.OpenForms.Cast<Form>().Where(f => f.GetType() == text.DeclaringType).ToList();
                    if (boxes.Count > 0) lastMessageBox = DateTime.Now;
                    foreach (var box in boxes.Where(f => f.IsHandleCreated && !answered.Contains(f)))
                    {
                        answered.Add(box);
                        lock (Messages) Messages.Add((string)text.GetValue(box));
                        var answer = (MessageBoxButtons)buttons.GetValue(box) == MessageBoxButtons.YesNo ? DialogResult.Yes : DialogResult.OK;
                        box.BeginInvoke(new Action(() => box.DialogResult = answer));
                    }
                }
                catch (Exception) { }
                Thread.Sleep(10);
            }
        }

        public override void Write(string message) { }

        public override void WriteLine(string message)
        {
            lock (DebugLines) DebugLines.Add(message);
        }

        protected override void Dispose(bool disposing)
        {
            stopping = true;
            Trace.Listeners.Remove(this);
            marshal.BeginInvoke(new Action(Application.ExitThread));
            Api.Stop();
            base.Dispose(disposing);
        }
    }
}
