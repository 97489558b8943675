// Stands in for the Janus.Windows.FilterEditor types; it is not them.
// The filter bar is a plain panel that keeps the settings its callers give it.
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.Common;
using Janus.Windows.UI.Dock;

namespace Janus.Windows.FilterEditor
{
    public class FilterEditor : Panel
    {
        public FilterEditor()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        public bool AutoApply { get; set; }
        public bool AutomaticHeightResize { get; set; }
        public PanelInnerAreaStyle InnerAreaStyle { get; set; }
        public Size MinSize { get; set; }
        public ScrollMode ScrollMode { get; set; }
        public int ScrollStep { get; set; }
        public Control SourceControl { get; set; }
        public VisualStyleManager VisualStyleManager { get; } = new VisualStyleManager();
    }
}
