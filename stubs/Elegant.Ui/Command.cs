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
                foreach (var c in list) SetEnabled(c, value);
            }
        }

        static void SetEnabled(Swf.Control c, bool value)
        {
            if (c.IsDisposed) return;
            if (c.InvokeRequired) c.BeginInvoke((Action)(() => c.Enabled = value));
            else c.Enabled = value;
        }

        // Moves a control from the command named oldName to the one named newName.
        internal static void Bind(Swf.Control c, string oldName, string newName)
        {
            Command cmd = null;
            lock (commands)
            {
                if (!string.IsNullOrEmpty(oldName) && bound.TryGetValue(oldName, out var old)) old.Remove(c);
                if (string.IsNullOrEmpty(newName)) return;
                if (!bound.TryGetValue(newName, out var list)) bound[newName] = list = new List<Swf.Control>();
                list.Add(c);
                commands.TryGetValue(newName, out cmd);
            }
            if (cmd != null) SetEnabled(c, cmd.enabled);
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
