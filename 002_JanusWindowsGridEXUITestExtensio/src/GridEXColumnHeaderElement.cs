/*
 * Wraps a grid column-header element so that bringing it into view goes through its accessible
 * object. Construction turns on automatic ensure-visible, and the scroll override reports the
 * header's own position.
 */
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Accessibility;
using System.Runtime.InteropServices;
using System.Reflection;

namespace Janus.Windows.GridEX.UITestExtension
{
    [ComVisible(true)]
    public class GridEXColumnHeaderElement : JanusTechnologyElement
    {


        internal GridEXColumnHeaderElement(GridEXTechnologyManager technologyManager,
    IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
            this.SetOption(UITechnologyElementOption.AutoEnsureVisible, true);
        }


        public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
        {
            // NativeElement must be an object array with the accessible object first. Any other
            // shape makes this cast or index throw before the base fallback is reached.
            Accessibility.IAccessible foundOleChild = ((object[])this.NativeElement)[0] as Accessibility.IAccessible;
            if (foundOleChild != null)
            {
                foundOleChild.accSelect(0, Missing.Value);
                int x, y, w, h;
                x = -1;
                y = -1;
                w = -1;
                h = -1;
                // The output point is the top-left of this element's bounding rectangle, so pointX
                // and pointY are ignored on this path.
                GetBoundingRectangle(out x, out y, out w, out h);
                outpointX = x;
                outpointY = y;
                return;
            }

            base.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
        }
    }
}
