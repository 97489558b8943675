/*
 * Wraps a grid row element so that bringing it into view works through its accessible object.
 * Construction enables automatic ensure-visible, and the scroll override selects the row and
 * reports its bounding rectangle's top-left as the point to use.
 */
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Accessibility;
using System.Runtime.InteropServices;
using System.Reflection;

namespace Janus.Windows.GridEX.UITestExtension
{
    [ComVisible(true)]
    public class GridEXRowElement : JanusTechnologyElement
    {


        internal GridEXRowElement(GridEXTechnologyManager technologyManager,
    IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
            this.SetOption(UITechnologyElementOption.AutoEnsureVisible, true);

        }

        public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
        {
            // This requires NativeElement to be an object array with the accessible object first;
            // otherwise the cast or the index throws.
            Accessibility.IAccessible foundOleChild = ((object[])this.NativeElement)[0] as Accessibility.IAccessible;
            if (foundOleChild != null)
            {
                foundOleChild.accSelect(0,Missing.Value);
                int x, y, w, h;
                x = -1;
                y = -1;
                w = -1;
                h = -1;
                GetBoundingRectangle(out x, out y, out w, out h);
                outpointX = x;
                outpointY = y;
                return;
            }
           
            base.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
        }

      
    }
}
