/*
 * Test-control class for GridEX parts that have no class of their own; the parameterless
 * constructor passes a null container to the other one, which tags the control with the GridEX
 * technology name.
 */
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.WinControls;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>Any other GridEX part (buttons, editors, drop-downs) as a test control.</summary>
    public class WinGridEXElement : WinControl
    {
        public WinGridEXElement() : this(null)
        {
        }

        public WinGridEXElement(UITestControl container) : base(container)
        {
            this.TechnologyName = Utilities.GridEXTechnologyName;
        }

        public new abstract class PropertyNames : WinControl.PropertyNames
        {
            protected PropertyNames()
            {
            }
        }
    }
}
