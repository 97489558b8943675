// Stands in for the Janus.Windows.UI.Tab and Janus.Windows.UI.Dock types; it is not them.
// The tab control is a WinForms TabControl with Janus-style names and events.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Janus.Windows.UI.Dock
{
    public enum PanelInnerAreaStyle { UseFormatStyle, DefaultGroupBoxForm }

    public enum ScrollMode { None, Horizontal, Vertical, Both, Pager }
}

namespace Janus.Windows.UI.Tab
{
    public enum TabVisualStyle { Standard, Office2003, Office2007, VS2005 }

    public class TabEventArgs : EventArgs
    {
        public TabEventArgs(UITabPage page) { Page = page; }
        public UITabPage Page { get; }
    }

    public class UITabPage : TabPage
    {
        public UITabPage() { UseVisualStyleBackColor = false; }
    }

    public class UITab : TabControl, ISupportInitialize
    {
        public UITab()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        public TabVisualStyle VisualStyle { get; set; }

        // Raised when another page becomes the selected one.
        public event EventHandler<TabEventArgs> SelectedTabChanged;

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            SelectedTabChanged?.Invoke(this, new TabEventArgs(SelectedTab as UITabPage));
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
