using System;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>
    /// Implements a UITestActionFilter instance that migrates a DragAction or DragDropAction action for a GridEXButtonElement instance 
    /// to a MouseClick action and then adds a SetValue action for a CellDropDownElement.
    /// </summary>
    public class CellButtonDragActionFilter : UITestActionFilter 
    {
        #region UITestActionFilter Members
        /// <summary>
        /// Gets a value that indicates whether additional time is inserted between actions to compensate for resource latency.
        /// </summary>
        public override bool ApplyTimeout
        {
            get {
                return false;
            }
        }

        /// <summary>
        /// Gets the category of this UITestActionFilter instance.
        /// </summary>
        public override UITestActionFilterCategory Category
        {
            get
            {
                return UITestActionFilterCategory.Finalize;
            }
        }

        /// <summary>
        /// Gets a value that indicates whether this UITestActionFilter instance is active.
        /// </summary>
        public override bool Enabled
        {
            get {
                return true;
            }
        }

        /// <summary>
        /// Gets the UITestActionFilterType type of this UITestActionFilter instance.
        /// </summary>
        public override UITestActionFilterType FilterType
        {
            get {
                return UITestActionFilterType.Binary;
            }
        }

        /// <summary>
        /// Gets the name of the collection of UITestActionFilter instances that this UITestActionFilter instance 
        /// is a part of.
        /// </summary>
        public override string Group
        {
            get {
                return "JanusActionFilters";
            }
        }

        /// <summary>
        /// Gets the name used to identify this UITestActionFilter within its collection.
        /// </summary>
        public override string Name
        {
            get {
                return "CellButtonActionFilter";
            }
        }

        /// <summary>
        /// Examines an action in an action stack and determines whether the action should be replaced with another action.
        /// </summary>
        /// <param name="actionStack">An action stack.</param>
        /// <returns>true if the action was changed; otherwise, false.</returns>
        public override bool ProcessRule(IUITestActionStack actionStack)
        {
            // Only the newest recorded action is examined; anything below it on the stack is left
            // untouched.
            UITestAction obj = actionStack.Peek();
            GridEXButtonElement control = obj.UIElement as GridEXButtonElement;
            if (control != null)
            {
                // Try handle drag drop action
                DragDropAction dragDropAction = obj as DragDropAction;
                if (dragDropAction != null)
                {
                    // The drag or drop is removed first, so the click that replaces it sits where
                    // it was and a value step can be stacked above it.
                    actionStack.Pop();
                    // Only the start point of the drag is kept, so on playback the button is
                    // clicked where the recorded gesture began.
                    MouseAction mouseAction = new MouseAction(dragDropAction.MouseButton, 
                        MouseActionType.Click, dragDropAction.StartLocation);
                    mouseAction.UIElement = dragDropAction.UIElement;

                    actionStack.Push(mouseAction);
                    if (dragDropAction.TargetElement is CellDropDownElement)
                    {
                        CellDropDownElement cellDropDown = dragDropAction.TargetElement as CellDropDownElement;
                        // The value step is added only when the drop-down belongs to the cell that
                        // owns this button; a drop onto another cell's drop-down keeps only the
                        // click.
                        if (cellDropDown.CellOwner != null && cellDropDown.CellOwner.Equals(control.TechnologyManager.GetParent(control)))
                        {
                            // The value is read from the cell at recording time, so the test
                            // replays the final value rather than the pointer path through the
                            // list.
                            actionStack.Push(new SetValueAction(cellDropDown.CellOwner, 
                                cellDropDown.CellOwner.Value));
                        }
                    }
                    // The drag-drop branch reports a change, as does the plain drag branch below,
                    // which swaps in a click.
                    return true;
                }
                // Try Handle Drag Action
                DragAction dragAction = obj as DragAction;
                if (dragAction != null)
                {
                    // A plain drag has no target element, so it becomes a click and no value step
                    // is added.
                    actionStack.Pop();
                    MouseAction mouseAction = new MouseAction(dragAction.MouseButton, 
                        MouseActionType.Click, dragAction.StartLocation);
                    mouseAction.UIElement = dragAction.UIElement;

                    actionStack.Push(mouseAction);
                    return true;
                }
            }
            return false;
        }
       #endregion
    }
}
