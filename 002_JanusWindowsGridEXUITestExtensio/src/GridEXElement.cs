/*
 * Represents the grid's window or client area, which GridEXTechnologyManager.GetElement creates
 * for the Window and Client control types; it is built with no scroll options.
 */
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Accessibility;
using System.Runtime.InteropServices;

namespace Janus.Windows.GridEX.UITestExtension
{
    [ComVisible(true)]
    public class GridEXElement: JanusTechnologyElementBase
    {
       

        internal GridEXElement(GridEXTechnologyManager technologyManager,
        IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
            this.SetOption(UITechnologyElementOption.ScrollOptions, ScrollOptions.None);
        }
    }
}
