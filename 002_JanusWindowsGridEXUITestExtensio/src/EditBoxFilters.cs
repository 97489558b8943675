using System;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITesting;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>
    /// Implements a UITestActionFilter instance that changes the element being manipulated for any actions that have a sub-element
    /// identifying the text box of an editbox in the set value.
    /// </summary>
    public class EditBoxFilters : UITestActionFilter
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
                return "Janus EditControl Filter";
            }
        }

        /// <summary>
        /// Gets the name used to identify this UITestActionFilter within its collection.
        /// </summary>
        public override string Name
        {
            get {
                return "JanusEditControlFilter";
            }
        }

        /// <summary>
        /// Examines an action in an action stack and determines whether the action should be replaced with another action.
        /// </summary>
        /// <param name="actionStack">An action stack.</param>
        /// <returns>true if the action was changed; otherwise, false.</returns>
        public override bool ProcessRule(IUITestActionStack actionStack)
        {
            UITestAction obj = actionStack.Peek();
            EditInnerTextBoxElement edit = obj.UIElement as EditInnerTextBoxElement;
            if (edit != null)
            {
                // The action is moved to the parent edit control for every action type before the
                // type checks, so even Enter, Escape and Tab that return false are recorded
                // against the parent.
                obj.UIElement = edit.ParentEdit;
                SendKeysAction action = obj as SendKeysAction;
                if (action != null)
                {
                    string text = action.Text;
                    // Enter, Escape and Tab are kept as key presses because they end or leave the
                    // edit, not change its text.
                    if (string.Equals("{Enter}", text, StringComparison.OrdinalIgnoreCase))
                    {
                        return false;
                    }
                    if (string.Equals("{Escape}", text, StringComparison.OrdinalIgnoreCase) || string.Equals("{Tab}", text, StringComparison.OrdinalIgnoreCase))
                    {
                        return false;
                    }
                    else
                    {
                        
                        // Peek(1) is the action just below the newest one; a guard of more than
                        // one item keeps it from reading past the bottom of the stack.
                        if (actionStack.Count > 1)
                        {
                            SetValueAction oldChange = actionStack.Peek(1) as SetValueAction;
                            // An earlier value step for the same edit box is dropped, so a run of
                            // keystrokes leaves one value step with the final text.
                            if ((oldChange != null) && oldChange.UIElement.Equals(edit.ParentEdit))
                            {
                                // This Pop removes the newest action, the key press, which leaves
                                // the older value step on top; the second Pop below then removes
                                // that value step.
                                actionStack.Pop();
                            }
                        }

                        // The wait lets the control process the keystroke before its text is read
                        // back from the window.
                        Playback.Wait(150);
                        // The text is read from the window handle, not built from the keys, so
                        // edits such as Backspace or a selection replace are captured as the final
                        // string.
                        text = Utilities.GetEditText(edit.WindowHandle);
                        SetValueAction setValueAction = new SetValueAction(edit.ParentEdit, text);
                        actionStack.Pop();
                        actionStack.Push(setValueAction);
                        return true;
                    }
                }
                // Clicks inside the inner text box are dropped but reported as unchanged.
                MouseAction mouseAction = obj as MouseAction;
                if (mouseAction != null)
                {
                    actionStack.Pop();
                    return false;
                }
            }
            else
            {
                ComboDropDownElement comboDropDown = obj.UIElement as ComboDropDownElement;
                if(comboDropDown != null)
                {
                    JanusEditElement combo = comboDropDown.ParentCombo;
                    // A drop-down with no owning combo cannot be turned into a value step, so its
                    // action is discarded.
                    if(combo == null)
                    {
                        actionStack.Pop();
                    }
                    else
                    {
                        MouseAction mouseAction = obj as MouseAction;
                        // Only a click sets the value; other mouse action types on the drop-down
                        // are left in place.
                        if (mouseAction != null && mouseAction.ActionType == MouseActionType.Click)
                        {
                            actionStack.Pop();
                            // The wait lets the combo take the chosen item before its value is
                            // read.
                            Playback.Wait(150);
                            SetValueAction setValueAction = new SetValueAction(combo, combo.Value);
                            actionStack.Push(setValueAction);
                            return true;
                        }
                        DragDropAction dragDropAction = obj as DragDropAction;
                        if (dragDropAction != null)
                        {
                            actionStack.Pop();
                            return true;
                        }
                    }
                }
                else
                {
                    JanusEditBoxButton button = obj.UIElement as JanusEditBoxButton;
                    if (button != null)
                    {
                        // Dragging the edit box button is discarded, because the value it leads to
                        // is recorded by the other branches.
                        DragDropAction dragDropAction = obj as DragDropAction;
                        if (dragDropAction != null)
                        {
                            actionStack.Pop();
                            
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        #endregion
    }
}
