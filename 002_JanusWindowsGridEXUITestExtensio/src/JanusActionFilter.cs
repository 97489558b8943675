using System;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>
    /// Implements a UITestActionFilter instance that converts keyboard escape and return actions for an EditControl into a 
    /// set value action so any value changed as a result of the an edit can be tracked correctly.
    /// </summary>
    public class JanusActionFilter : UITestActionFilter
    {
        #region UITestActionFilter Members
        /// <summary>
        /// Gets a value that indicates whether additional time is inserted between actions to compensate for resource latency.
        /// </summary>
        public override bool ApplyTimeout
        {
            get {
                return true;
            }
        }

        /// <summary>
        /// Gets the category of this UITestActionFilter instance.
        /// </summary>
        public override UITestActionFilterCategory Category
        {
            get {
                return UITestActionFilterCategory.PreGeneral;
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
                return "JanusActionFilter";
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
            try
            {
                // Handle Grid Combo in same manner as EditBoxes
                GridEXCellElement cell = null;
                CellDropDownElement comboDropDown = obj.UIElement as CellDropDownElement;
                if (comboDropDown != null)
                {
                    // A drop-down with no owning cell is discarded, and that change is reported.
                    cell = comboDropDown.CellOwner;
                    if (cell == null)
                    {
                        actionStack.Pop();
                        return true;
                    }
                    else
                    {
                        MouseAction mouseAction = obj as MouseAction;
                        // A click in the cell drop-down becomes a value step on the cell,
                        // mirroring how the combo box drop-down is handled.
                        if (mouseAction != null && mouseAction.ActionType == MouseActionType.Click)
                        {
                            actionStack.Pop();
                            Playback.Wait(150);
                            SetValueAction setValueAction = new SetValueAction(cell, cell.Value);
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
                CellEditorElement cellEditor = null;
                cellEditor = obj.UIElement as CellEditorElement;
                if (cellEditor != null)
                {
                    cell = cellEditor.CellOwner;
                    if (cell != null)
                    {
                        // A state change on a check editor becomes a text value: "True" when
                        // checked, "{Null}" when indeterminate, "False" otherwise.
                        SetStateAction ssa = obj as SetStateAction;
                        if (ssa != null)
                        {
                            actionStack.Pop();
                            string text = "False";
                            // Checked is tested first, so a state carrying both Checked and
                            // Indeterminate records "True".
                            if ((ssa.States & ControlStates.Checked) == ControlStates.Checked)
                            {
                                text = "True";
                            }
                            else if ((ssa.States & ControlStates.Indeterminate) == ControlStates.Indeterminate)
                            {
                                text = "{Null}";
                            }
                            SetValueAction setValueAction = new SetValueAction(cell, text);
                            actionStack.Push(setValueAction);
                            return true;
                        }
                    }
                }

                SendKeysAction action = obj as SendKeysAction;
                if (action != null && cellEditor != null)
                {
                    string text = action.Text;
                    cell = cellEditor.CellOwner;
                    if (cell != null)
                    {
                        if (string.Equals("{Enter}", text, StringComparison.OrdinalIgnoreCase))
                        {

                            actionStack.Pop();
                            // When the cell already has focus in the grid, Enter commits the edit
                            // and is recorded as the cell's value; otherwise the key is re-sent to
                            // the cell.
                            if (Utilities.IsCellFocusedInGrid(cell.TableOwner, cell))
                            {
                                Playback.Wait(150);
                                SetValueAction enterAction = new SetValueAction(cell, cell.Value);
                                actionStack.Push(enterAction);
                            }
                            else
                            {
                                SendKeysAction sendKeys = new SendKeysAction(cell);
                                sendKeys.Text = action.Text;
                                actionStack.Push(sendKeys);
                            }
                            return true;
                        }
                        else if (string.Equals("{Escape}", text, StringComparison.OrdinalIgnoreCase) || string.Equals("{Tab}", text, StringComparison.OrdinalIgnoreCase))
                        {
                            actionStack.Pop();
                            SendKeysAction sendKeys = new SendKeysAction(cell);
                            sendKeys.Text = action.Text;
                            actionStack.Push(sendKeys);
                            return true;
                        }

                        // An earlier value step for the same cell is dropped, so typing collapses
                        // into one value step.
                        if (actionStack.Count > 1)
                        {
                            SetValueAction oldChange = actionStack.Peek(1) as SetValueAction;
                            if ((oldChange != null) && oldChange.UIElement.Equals(cell))
                            {
                                // The joined text is overwritten two lines below by the cell's
                                // current value.
                                text = oldChange.Value + text;
                                actionStack.Pop();
                            }
                        }
                        // The value comes from the cell, not from the keys, so the step holds what
                        // the grid actually accepted.
                        text = cell.Value;
                        SetValueAction setValueAction = new SetValueAction(cell, text);
                        // After an earlier step was dropped, this removes that value step;
                        // otherwise it removes the key press itself.
                        actionStack.Pop();
                        actionStack.Push(setValueAction);
                        return true;
                    }
                } 
            }
            catch
            {
            }
            return false;
        }
        #endregion
    }
}
