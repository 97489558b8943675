// Stands in for the Coded UI Test framework's recorded actions and action filters
// (Microsoft.VisualStudio.TestTools.UITest.Common); it is not it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;

namespace Microsoft.VisualStudio.TestTools.UITest.Common
{
    public abstract class UITestAction
    {
        public UITechnologyElement UIElement { get; set; }
    }

    public class SetValueAction : UITestAction
    {
        public SetValueAction(UITechnologyElement uiElement, object value) { UIElement = uiElement; Value = value; }
        public object Value { get; set; }
    }

    public class SendKeysAction : UITestAction
    {
        public SendKeysAction(UITechnologyElement element) { UIElement = element; }
        public string Text { get; set; }
    }

    public class MouseAction : UITestAction
    {
        /// <summary>
        /// This stub drops the button and location arguments and leaves UIElement unset; the
        /// framework's MouseAction keeps the button and location it is given.
        /// </summary>
        public MouseAction(MouseButtons button, MouseActionType actionType, Point location) { ActionType = actionType; }
        public MouseActionType ActionType { get; private set; }
    }

    public class DragAction : UITestAction
    {
        public DragAction(UITechnologyElement element, MouseButtons button, Point startLocation) { UIElement = element; MouseButton = button; StartLocation = startLocation; }
        public MouseButtons MouseButton { get; private set; }
        public Point StartLocation { get; private set; }
    }

    public class DragDropAction : UITestAction
    {
        public DragDropAction(UITechnologyElement element, MouseButtons button, Point startLocation, UITechnologyElement targetElement)
        {
            UIElement = element; MouseButton = button; StartLocation = startLocation; TargetElement = targetElement;
        }
        public MouseButtons MouseButton { get; private set; }
        public Point StartLocation { get; private set; }
        public UITechnologyElement TargetElement { get; private set; }
    }

    public class SetStateAction : UITestAction
    {
        public SetStateAction(UITechnologyElement element, ControlStates states) { UIElement = element; States = states; }
        public ControlStates States { get; private set; }
    }

    public enum MouseActionType { Click }

    public interface IUITestActionStack
    {
        int Count { get; }
        UITestAction Peek();
        UITestAction Peek(int index);
        UITestAction Pop();
        void Push(UITestAction action);
    }

    // The recorder's stack: the newest action is on top; Record pushes an action and then lets
    // each enabled filter of the loaded extensions rewrite the stack once, category by category.
    public class UITestActionStack : IUITestActionStack
    {
        readonly List<UITestAction> items = new List<UITestAction>();

        public int Count { get { return items.Count; } }
        public UITestAction Peek() { return Peek(0); }
        public UITestAction Peek(int index) { return items[items.Count - 1 - index]; }
        public UITestAction Pop() { var a = Peek(); items.RemoveAt(items.Count - 1); return a; }
        public void Push(UITestAction action) { items.Add(action); }
        public UITestAction[] ToArray() { return items.ToArray(); }

        public void Record(UITestAction action)
        {
            Push(action);
            foreach (var filter in Playback.ActionFilters.Where(f => f.Enabled).OrderBy(f => f.Category))
                if (Count > 0) filter.ProcessRule(this);
        }
    }

    public abstract class UITestActionFilter
    {
        public abstract bool ApplyTimeout { get; }
        public abstract UITestActionFilterCategory Category { get; }
        public abstract bool Enabled { get; }
        public abstract UITestActionFilterType FilterType { get; }
        public abstract string Group { get; }
        public abstract string Name { get; }
        public abstract bool ProcessRule(IUITestActionStack actionStack);
    }

    // The categories the extension's filters use, in the order Record runs them: key presses are
    // turned into compound actions before the general filters see them, the final pass comes last.
    public enum UITestActionFilterCategory { PreSimpleToCompoundActionConversion, PreGeneral, Finalize }

    public enum UITestActionFilterType { Unary, Binary }
}
