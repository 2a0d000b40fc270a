// Stands in for Elegant.Ui (the ribbon control library): buttons, separators, labels, text boxes,
// panels, their pictures and screen tips, on System.Windows.Forms.
using System;
using System.Collections.Generic;
using System.Drawing;
using Swf = System.Windows.Forms;

namespace Elegant.Ui
{
    public class Control : Swf.Control
    {
        public string Id { get; set; }
    }

    public class ControlImage
    {
        public ControlImage(string state, Image image) { State = state; Image = image; }
        public string State { get; }
        public Image Image { get; }
    }

    public class ControlImageList
    {
        public List<ControlImage> Images { get; } = new List<ControlImage>();

        internal Image Pick()
        {
            var normal = Images.Find(i => i.State == "Normal" && i.Image != null);
            return normal?.Image ?? Images.Find(i => i.Image != null)?.Image;
        }
    }

    // Caption and text of a screen tip, shown as the control's tool tip.
    public class ScreenTipInfo
    {
        static Swf.ToolTip tip;
        readonly Swf.Control owner;
        string caption, text;

        internal ScreenTipInfo(Swf.Control owner) { this.owner = owner; }

        public string Caption { get => caption; set { caption = value; Show(); } }
        public string Text { get => text; set { text = value; Show(); } }

        void Show()
        {
            if (tip == null) tip = new Swf.ToolTip();
            var tipText = string.IsNullOrEmpty(text) ? caption : string.IsNullOrEmpty(caption) ? text : caption + Environment.NewLine + text;
            tip.SetToolTip(owner, tipText);
        }
    }

    // A ribbon button: its picture above its text; a click raises Click, then its command.
    public class Button : Control
    {
        // A click as from the mouse, when the button is enabled.
        public void PerformClick() { if (Enabled) OnClick(EventArgs.Empty); }

        string commandName;
        bool hot;

        public Button()
        {
            SetStyle(Swf.ControlStyles.Selectable | Swf.ControlStyles.StandardDoubleClick, false);
            SetStyle(Swf.ControlStyles.OptimizedDoubleBuffer | Swf.ControlStyles.ResizeRedraw, true);
            ScreenTip = new ScreenTipInfo(this);
        }

        public ControlImageList LargeImages { get; } = new ControlImageList();
        public ControlImageList SmallImages { get; } = new ControlImageList();
        public ScreenTipInfo ScreenTip { get; }
        public ContentAlignment TextAlign { get; set; } = ContentAlignment.BottomCenter;
        public string InformativenessFixedLevel { get; set; }
        public string InformativenessMinimumLevel { get; set; }

        public string CommandName
        {
            get => commandName;
            set { Command.Bind(this, commandName, value); commandName = value; }
        }

        // A mouse-leave lost to a modal box leaves hot set; the pointer's place decides.
        protected virtual bool Highlighted => hot && ClientRectangle.Contains(PointToClient(MousePosition));

        Image Picture(out int side)
        {
            var img = LargeImages.Pick();
            side = 32;
            if (img == null) { img = SmallImages.Pick(); side = 16; }
            return img;
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            var textSize = Swf.TextRenderer.MeasureText(Text ?? "", Font);
            if (Picture(out int side) == null) return new Size(textSize.Width + 16, textSize.Height + 10);
            return new Size(Math.Max(side + 8, textSize.Width + 10), 66);
        }

        protected override void OnPaint(Swf.PaintEventArgs e)
        {
            var g = e.Graphics;
            if (Highlighted && Enabled)
            {
                g.FillRectangle(SystemBrushes.GradientInactiveCaption, ClientRectangle);
                g.DrawRectangle(SystemPens.Highlight, 0, 0, Width - 1, Height - 1);
            }
            var img = Picture(out int side);
            var textArea = ClientRectangle;
            if (img != null)
            {
                int x = (Width - side) / 2, y = 4;
                if (Enabled) g.DrawImage(img, x, y, side, side);
                else using (var bitmap = new Bitmap(img, side, side)) Swf.ControlPaint.DrawImageDisabled(g, bitmap, x, y, BackColor);
                textArea = new Rectangle(0, y + side + 2, Width, Height - y - side - 2);
            }
            Swf.TextRenderer.DrawText(g, Text, Font, textArea, Enabled ? ForeColor : SystemColors.GrayText,
                Swf.TextFormatFlags.HorizontalCenter | Swf.TextFormatFlags.WordBreak |
                (img != null ? Swf.TextFormatFlags.Top : Swf.TextFormatFlags.VerticalCenter));
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            Command.Execute(CommandName, this);
        }

        protected override void OnMouseEnter(EventArgs e) { hot = true; Invalidate(); base.OnMouseEnter(e); }
        protected override void OnMouseLeave(EventArgs e) { hot = false; Invalidate(); base.OnMouseLeave(e); }
        protected override void OnEnabledChanged(EventArgs e) { Invalidate(); base.OnEnabledChanged(e); }

        protected override void OnTextChanged(EventArgs e)
        {
            Invalidate();
            Parent?.PerformLayout();
            base.OnTextChanged(e);
        }
    }

    public class ToggleButton : Button
    {
        bool pressed;

        public event EventHandler PressedChanged;

        public bool Pressed
        {
            get => pressed;
            set
            {
                if (pressed == value) return;
                pressed = value;
                Invalidate();
                PressedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override bool Highlighted => pressed || base.Highlighted;

        protected override void OnClick(EventArgs e)
        {
            Pressed = !Pressed;
            base.OnClick(e);
        }
    }

    // A line between controls: upright in a ribbon group, flat when wider than tall.
    public class Separator : Control
    {
        public Separator() { Size = new Size(8, 66); }

        public override Size GetPreferredSize(Size proposedSize) => new Size(8, 66);

        protected override void OnPaint(Swf.PaintEventArgs e)
        {
            if (Width > Height) e.Graphics.DrawLine(SystemPens.ControlDark, 4, Height / 2, Width - 4, Height / 2);
            else e.Graphics.DrawLine(SystemPens.ControlDark, Width / 2, 4, Width / 2, Height - 4);
        }
    }

    public class BackstageViewSeparator : Separator
    {
        public BackstageViewSeparator() { Size = new Size(140, 9); }
    }

    public class Label : Swf.Label
    {
        public Label() { AutoSize = true; }
    }

    public class Panel : Swf.Panel
    {
    }

    public class TextBox : Swf.TextBox
    {
        string commandName;

        public TextBox() { ScreenTip = new ScreenTipInfo(this); }

        public string Id { get; set; }
        public ScreenTipInfo ScreenTip { get; }
        public int TextEditorWidth { get => Width; set => Width = value; }

        public string CommandName
        {
            get => commandName;
            set { Command.Bind(this, commandName, value); commandName = value; }
        }
    }
}
