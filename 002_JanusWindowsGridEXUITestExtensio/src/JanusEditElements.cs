using System.Runtime.InteropServices;
using Microsoft.VisualStudio.TestTools.UITest.Extension;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>The edit part of a Janus edit box or combo: the element actions are recorded on.</summary>
    [ComVisible(true)]
    public class JanusEditElement : JanusTechnologyElement
    {
        internal JanusEditElement(JanusEditTechnologyManager technologyManager, IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
        }
    }

    /// <summary>The button of a Janus edit box.</summary>
    [ComVisible(true)]
    public class JanusEditBoxButton : JanusTechnologyElement
    {
        internal JanusEditBoxButton(JanusEditTechnologyManager technologyManager, IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
        }
    }

    /// <summary>The window of a Janus edit control; searches for its edit, combo and button start here.</summary>
    [ComVisible(true)]
    public class JanusEditContainer : JanusTechnologyElementBase
    {
        internal JanusEditContainer(JanusEditTechnologyManager technologyManager, IUITechnologyElement innerElement)
            : base(technologyManager, innerElement)
        {
        }
    }
}
