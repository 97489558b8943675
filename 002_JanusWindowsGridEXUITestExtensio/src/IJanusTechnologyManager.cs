using Microsoft.VisualStudio.TestTools.UITest.Extension;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>What the element wrappers need of the manager that made them.</summary>
    internal interface IJanusTechnologyManager
    {
        UITechnologyElement GetElement(IUITechnologyElement innerElement);
        UITechnologyManager InnerManager { get; }
    }
}
