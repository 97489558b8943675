/*
 * Wraps a row's expand button, which has no scrolling logic of its own. It makes itself visible by
 * handing the request to its parent row.
 */
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using System.Runtime.InteropServices;
using Accessibility;

namespace Janus.Windows.GridEX.UITestExtension
{
      [ComVisible(true)]
    public class GridEXRowExpandElement : JanusTechnologyElement
    {


          internal GridEXRowExpandElement(GridEXTechnologyManager technologyManager,
      IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
            this.SetOption(UITechnologyElementOption.AutoEnsureVisible, true);

        }

        public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
        {
            // If the parent reported by the technology manager is null or not a GridEXRowElement,
            // the base scrolling is used instead.
            GridEXRowElement row = this.TechnologyManager.GetParent(this) as GridEXRowElement;
            if (row != null)
            {
                row.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
                return;
            }
            base.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
        }
      


    }
}
