// Stands in for Elegant.Ui (the ribbon control library): its components, message box, skin and
// licence entry points, and enums, as the program uses them.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using Swf = System.Windows.Forms;

namespace Elegant.Ui
{
    public class ApplicationMenu : Component, ISupportInitialize
    {
        public ApplicationMenu(IContainer container) { container?.Add(this); }

        public int ContentMinimumHeight { get; set; }
        public bool KeepPopupsWithOffsetPlacementWithinPlacementArea { get; set; }
        public PopupPlacementMode PlacementMode { get; set; }
        public Size Size { get; set; }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    // Kept only: the form keeps its own frame here.
    public class FormFrameSkinner : Component
    {
        public Swf.Form Form { get; set; }
    }

    public class ContextMenuExtenderProvider : Component
    {
        public ContextMenuExtenderProvider(IContainer container) { container?.Add(this); }
    }

    // Screen tips for any control, shown as its tool tip.
    public class ScreenTip : Component
    {
        readonly Dictionary<Swf.Control, ScreenTipInfo> tips = new Dictionary<Swf.Control, ScreenTipInfo>();

        public ScreenTip(IContainer container) { container?.Add(this); }

        public ScreenTipInfo GetScreenTip(Swf.Control control)
        {
            if (!tips.TryGetValue(control, out var tip)) tips[control] = tip = new ScreenTipInfo(control);
            return tip;
        }
    }

    public static class MessageBox
    {
        public static Swf.DialogResult Show(Swf.IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) =>
            Swf.MessageBox.Show(owner, text, caption, (Swf.MessageBoxButtons)buttons, (Swf.MessageBoxIcon)icon);
    }

    // Values as in System.Windows.Forms.
    public enum MessageBoxButtons { OK = 0 }
    public enum MessageBoxIcon { Exclamation = 48, Information = 64 }

    // Themes are not drawn here: loading one does nothing.
    public static class SkinManager
    {
        public static void LoadEmbeddedTheme(EmbeddedTheme theme, Product product) { }
    }

    public static class RibbonLicenser
    {
        public static string LicenseKey { get; set; }
    }

    public enum EmbeddedTheme { }
    public enum Product { }
    public enum RibbonApplicationButtonStyle { CompactView }
    public enum BackstageViewStyle { Office2013 }
    public enum TabImageDisplayMode { LeftOfLabel }
    public enum TabMeasureMode { InnerContent }
    public enum PopupPlacementMode { BottomLeftCornerOrTopLeftCorner }
}
