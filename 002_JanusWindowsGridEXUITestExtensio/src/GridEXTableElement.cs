/*
 * Represents a table inside the grid. GridEXTechnologyManager.GetElement creates it for the Table
 * control type, and it adds nothing beyond the base element.
 */
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using System.Runtime.InteropServices;

namespace Janus.Windows.GridEX.UITestExtension
{
    [ComVisible(true)]
    public class GridEXTableElement :JanusTechnologyElement
    {


        internal GridEXTableElement(GridEXTechnologyManager technologyManager,
    IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
        }
    }
}
