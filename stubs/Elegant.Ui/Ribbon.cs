// Stands in for Elegant.Ui (the ribbon control library): the ribbon with its tab pages and groups,
// and the backstage view its "File" button shows.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using Swf = System.Windows.Forms;

namespace Elegant.Ui
{
    // A list that tells its owner of each item added.
    public class ItemList<T> : Collection<T>
    {
        readonly Action<T> added;

        internal ItemList(Action<T> added) { this.added = added; }

        public void AddRange(IEnumerable<T> items) { foreach (var item in items) Add(item); }

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            added(item);
        }
    }

    // Tab headers (after a "File" button that shows the backstage view) above the current page.
    public class Ribbon : Swf.Control, ISupportInitialize
    {
        readonly Swf.FlowLayoutPanel header = new Swf.FlowLayoutPanel { Dock = Swf.DockStyle.Top, Height = 26, WrapContents = false };
        readonly Swf.Panel body = new Swf.Panel { Dock = Swf.DockStyle.Fill };
        readonly Dictionary<RibbonTabPage, Swf.Label> heads = new Dictionary<RibbonTabPage, Swf.Label>();
        RibbonTabPage current;

        public Ribbon()
        {
            Dock = Swf.DockStyle.Top;
            Height = 124;
            TabPages = new ItemList<RibbonTabPage>(AddPage);
            Controls.Add(body);
            Controls.Add(header);
            var file = Head("File");
            file.MouseDown += (s, e) =>
            {
                if (BackstageView == null) return;
                if (BackstageView.Visible) BackstageView.Hide();
                else { BackstageView.Show(); BackstageView.BringToFront(); }
            };
            header.Controls.Add(file);
        }

        public string Id { get; set; }
        // Kept only: the ribbon itself runs no command.
        public string CommandName { get; set; }
        public bool AllowRibbonContextMenu { get; set; }
        /// <summary>
        /// Only stored in this stub: no key tip is ever shown, unlike Elegant.Ui, which shows key
        /// tips over the ribbon when the user presses Alt.
        /// </summary>
        public string ApplicationButtonKeyTip { get; set; }
        public RibbonApplicationButtonStyle ApplicationButtonStyle { get; set; }
        public BackstageView BackstageView { get; set; }
        /// <summary>
        /// This list and the three quick access toolbar settings below are only stored in this
        /// stub, which draws no quick access toolbar, unlike Elegant.Ui's ribbon, which has one
        /// that the user can customize.
        /// </summary>
        public List<Control> FrequentlyAddedToQuickAccessToolbarControls { get; } = new List<Control>();
        public bool QuickAccessToolbarCustomizationDialogEnabled { get; set; }
        public bool QuickAccessToolbarCustomizationEnabled { get; set; }
        public bool QuickAccessToolbarDropDownVisible { get; set; }
        public ItemList<RibbonTabPage> TabPages { get; }

        public event EventHandler CurrentTabPageChanged;

        public RibbonTabPage CurrentTabPage
        {
            get => current;
            set
            {
                if (current == value) return;
                current = value;
                if (value != null)
                {
                    Place(value);
                    value.BringToFront();
                }
                UpdateHeaders();
                CurrentTabPageChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        static Swf.Label Head(string text) => new Swf.Label
        {
            Text = text, AutoSize = true, Padding = new Swf.Padding(8, 4, 8, 4), Margin = new Swf.Padding(1, 2, 1, 0)
        };

        // Every page fills the body; the current one is in front.
        void Place(RibbonTabPage page)
        {
            if (page.Parent == body) return;
            page.Dock = Swf.DockStyle.Fill;
            body.Controls.Add(page);
        }

        void AddPage(RibbonTabPage page)
        {
            page.Owner = this;
            Place(page);
            var label = Head(page.Text);
            label.MouseDown += (s, e) =>
            {
                BackstageView?.Hide();
                CurrentTabPage = page;
                page.RaiseMouseDown(e);
            };
            heads[page] = label;
            header.Controls.Add(label);
            UpdateHeaders();
        }

        // Only plain properties change here: on Mono a new BorderStyle remakes the label's window,
        // even while it handles its own MouseDown.
        internal void UpdateHeaders()
        {
            foreach (var head in heads)
            {
                bool isCurrent = head.Key == current;
                head.Value.Text = head.Key.Text;
                head.Value.Visible = head.Key.TabVisible;
                head.Value.Enabled = head.Key.Enabled;
                head.Value.BackColor = isCurrent ? SystemColors.Window : SystemColors.Control;
            }
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // A ribbon page: its groups side by side. Visible and Enabled apply to its tab header.
    public class RibbonTabPage : Swf.FlowLayoutPanel, ISupportInitialize
    {
        internal Ribbon Owner;
        internal bool TabVisible = true;

        public RibbonTabPage() { WrapContents = false; }

        /// <summary>
        /// Only stored in this stub: the tab's key tip is never shown, unlike Elegant.Ui, which
        /// shows it when the user presses Alt.
        /// </summary>
        public string KeyTip { get; set; }

        internal void RaiseMouseDown(Swf.MouseEventArgs e) => OnMouseDown(e);

        protected override void SetVisibleCore(bool value)
        {
            TabVisible = value;
            base.SetVisibleCore(value);
            Owner?.UpdateHeaders();
        }

        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); Owner?.UpdateHeaders(); }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Owner?.UpdateHeaders(); }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // A ribbon group: its controls in a row, sized to fit, its caption below them.
    public class RibbonGroup : Swf.FlowLayoutPanel, ISupportInitialize
    {
        public RibbonGroup()
        {
            WrapContents = false;
            AutoSize = true;
            AutoSizeMode = Swf.AutoSizeMode.GrowAndShrink;
            Padding = new Swf.Padding(2, 2, 4, 18);
        }

        protected override void OnControlAdded(Swf.ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is Control) e.Control.AutoSize = true;
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            var size = base.GetPreferredSize(proposedSize);
            return new Size(Math.Max(size.Width, Swf.TextRenderer.MeasureText(Text ?? "", Font).Width + 10), Math.Max(size.Height, 92));
        }

        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }

        protected override void OnPaint(Swf.PaintEventArgs e)
        {
            base.OnPaint(e);
            Swf.TextRenderer.DrawText(e.Graphics, Text, Font, new Rectangle(0, Height - 18, Width, 18), SystemColors.GrayText,
                Swf.TextFormatFlags.HorizontalCenter | Swf.TextFormatFlags.VerticalCenter);
            e.Graphics.DrawLine(SystemPens.ControlDark, Width - 1, 4, Width - 1, Height - 4);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // Fills its parent when shown: a navigation bar (Back, one entry per page, separators) and the
    // current page.
    public class BackstageView : Swf.Control, ISupportInitialize
    {
        readonly Swf.FlowLayoutPanel nav = new Swf.FlowLayoutPanel
        {
            Dock = Swf.DockStyle.Left, Width = 150, FlowDirection = Swf.FlowDirection.TopDown, WrapContents = false,
            BackColor = SystemColors.ControlLight
        };
        readonly Swf.Panel content = new Swf.Panel { Dock = Swf.DockStyle.Fill };
        BackstageViewPage current;

        public BackstageView()
        {
            Dock = Swf.DockStyle.Fill;
            Visible = false;
            Controls.Add(content);
            Controls.Add(nav);
            var back = Entry("\u2190 Back");
            back.Click += (s, e) => Hide();
            nav.Controls.Add(back);
            Items = new ItemList<Swf.Control>(AddItem);
        }

        public string Id { get; set; }
        public BackstageViewStyle Style { get; set; }
        public int NavigationBarMaximumWidth { get => nav.Width; set => nav.Width = value; }
        public int NavigationBarMinimumWidth { get; set; }
        public ItemList<Swf.Control> Items { get; }

        public BackstageViewPage CurrentPage
        {
            get => current;
            set
            {
                current = value;
                content.Controls.Clear();
                if (value == null) return;
                value.Dock = Swf.DockStyle.Fill;
                content.Controls.Add(value);
            }
        }

        static Swf.Label Entry(string text) => new Swf.Label
        {
            Text = text, Size = new Size(140, 28), TextAlign = ContentAlignment.MiddleLeft, Padding = new Swf.Padding(8, 0, 0, 0)
        };

        void AddItem(Swf.Control item)
        {
            if (item is BackstageViewPage page)
            {
                var label = Entry(page.Text);
                label.Click += (s, e) => CurrentPage = page;
                page.TextChanged += (s, e) => label.Text = page.Text;
                nav.Controls.Add(label);
            }
            else nav.Controls.Add(item);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class BackstageViewPage : Swf.Panel
    {
    }
}
