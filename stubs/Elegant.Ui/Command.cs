// Stands in for Elegant.Ui (the ribbon control library): a command known by name. Controls whose
// CommandName names it follow its Enabled, and clicking one raises its Executed.
using System;
using System.Collections.Generic;
using Swf = System.Windows.Forms;

namespace Elegant.Ui
{
    public class Command
    {
        static readonly Dictionary<string, Command> commands = new Dictionary<string, Command>();
        static readonly Dictionary<string, List<Swf.Control>> bound = new Dictionary<string, List<Swf.Control>>();
        bool enabled = true;

        public Command(string name)
        {
            Name = name;
            lock (commands) commands[name] = this;
        }

        public string Name { get; }
        public event EventHandler Executed;

        public bool Enabled
        {
            get => enabled;
            set
            {
                enabled = value;
                List<Swf.Control> list;
                lock (commands) if (!bound.TryGetValue(Name, out list)) return; else list = new List<Swf.Control>(list);
                foreach (var control in list) SetEnabled(control, value);
            }
        }

        static void SetEnabled(Swf.Control control, bool value)
        {
            if (control.IsDisposed) return;
            if (control.InvokeRequired) control.BeginInvoke((Action)(() => control.Enabled = value));
            else control.Enabled = value;
        }

        // Moves a control from the command named oldName to the one named newName.
        internal static void Bind(Swf.Control control, string oldName, string newName)
        {
            Command cmd = null;
            lock (commands)
            {
                if (!string.IsNullOrEmpty(oldName) && bound.TryGetValue(oldName, out var old)) old.Remove(control);
                if (string.IsNullOrEmpty(newName)) return;
                if (!bound.TryGetValue(newName, out var list)) bound[newName] = list = new List<Swf.Control>();
                list.Add(control);
                commands.TryGetValue(newName, out cmd);
            }
            if (cmd != null) SetEnabled(control, cmd.enabled);
        }

        internal static void Execute(string name, object sender)
        {
            if (string.IsNullOrEmpty(name)) return;
            Command cmd;
            lock (commands) commands.TryGetValue(name, out cmd);
            if (cmd != null && cmd.enabled) cmd.Executed?.Invoke(sender, EventArgs.Empty);
        }
    }
}
