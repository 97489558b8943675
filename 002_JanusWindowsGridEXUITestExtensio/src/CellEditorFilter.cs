using System;
using Microsoft.VisualStudio.TestTools.UITest.Common;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>
    /// Implements a UITestActionFilter instance that removes left and right direction keys sent to a cell editor
    /// and, when the cell is not focused in the grid, replaces them with tab keys sent to the cell.
    /// </summary>
    public class CellEditorFilter : UITestActionFilter 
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
            get {
                return UITestActionFilterCategory.PreSimpleToCompoundActionConversion;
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
                return "CellEditorActionFilter";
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
                // Remove Right & Left direction keys.
                SendKeysAction key = obj as SendKeysAction;
                if (key != null)
                {
                    GridEXCellElement cell = null;
                    CellEditorElement cellEditor = null;

                    // Only keys sent to a cell editor are handled; keys sent to any other element
                    // pass through unchanged.
                    cellEditor = obj.UIElement as CellEditorElement;
                    if (cellEditor != null)
                    {
                        cell = cellEditor.CellOwner;
                    }
                    if (cellEditor != null)
                    {
                        string text = key.Text;
                        // Direction keys are dropped only when the editor has an owning cell,
                        // because the replacement keys are sent to that cell.
                        if (cell != null && Utilities.IsDirectionKey(text))
                        {
                            // The key is removed whether or not a replacement follows, so a
                            // direction key in a cell that already has focus in the grid is simply
                            // discarded.
                            actionStack.Pop();

                            if (!Utilities.IsCellFocusedInGrid(cell.TableOwner, cell))
                            {
                                SendKeysAction sendKeys = new SendKeysAction(cell);
                                // Ordinal comparison means only "{Left}" and "{Right}" spelled
                                // exactly that way become tab keys; any other direction key is
                                // re-sent to the cell unchanged.
                                if (string.CompareOrdinal(text, "{Left}") == 0)
                                {
                                    // Shift+Tab moves one cell back, matching a Left key that
                                    // leaves the editor.
                                    text = "+{TAB}";
                                }
                                else if (string.CompareOrdinal(text, "{Right}") == 0)
                                {
                                    text = "{TAB}";
                                }

                                sendKeys.Text = text;
                                actionStack.Push(sendKeys);
                            }
                            
                            return true;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return false;
        }
        #endregion
    }
}
