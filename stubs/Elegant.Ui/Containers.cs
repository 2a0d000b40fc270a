// Stands in for Elegant.Ui (the ribbon control library): the tab control with its typed pages, and
// the status bar with its areas and panes, on System.Windows.Forms.
using System;
using System.ComponentModel;
using Swf = System.Windows.Forms;

namespace Elegant.Ui
{
    public class TabControl : Swf.TabControl, ISupportInitialize
    {
        TabPage pending;

        public TabControl() { SetStyle(Swf.ControlStyles.SupportsTransparentBackColor, true); }

        public TabImageDisplayMode TabImageDisplayMode { get; set; }
        public TabMeasureMode TabMeasureMode { get; set; }

        public event EventHandler<TabPageChangedEventArgs> SelectedTabPageChanged;

        // A page not yet added is selected when it is added.
        public TabPage SelectedTabPage
        {
            get => SelectedTab as TabPage;
            set { if (value != null && TabPages.Contains(value)) SelectedTab = value; else pending = value; }
        }

        protected override void OnControlAdded(Swf.ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control == pending) { pending = null; SelectedTab = (TabPage)e.Control; }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            SelectedTabPageChanged?.Invoke(this, new TabPageChangedEventArgs());
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class TabPage : Swf.TabPage
    {
        public Swf.Control ActiveControl { get; set; }
        public string KeyTip { get; set; }
    }

    public class TabPageChangedEventArgs : EventArgs
    {
    }

    public class StatusBar : Swf.Panel
    {
        public StatusBar() { Dock = Swf.DockStyle.Bottom; Height = 22; }

        public StatusBarControlsArea ControlsArea { get; set; }
        public StatusBarNotificationsArea NotificationsArea { get; set; }
        public bool IntegrateWithForm { get; set; }
    }

    public class StatusBarControlsArea : Swf.FlowLayoutPanel
    {
        public StatusBarControlsArea() { Dock = Swf.DockStyle.Left; AutoSize = true; WrapContents = false; }
    }

    public class StatusBarNotificationsArea : Swf.FlowLayoutPanel
    {
        public StatusBarNotificationsArea() { Dock = Swf.DockStyle.Right; AutoSize = true; WrapContents = false; }
    }

    public class StatusBarPane : Swf.FlowLayoutPanel
    {
        public StatusBarPane() { AutoSize = true; WrapContents = false; }
    }
}
