/*
 * Shared helpers for the technology managers, providers and filters. They classify windows by the
 * managed control behind a handle (grid, grid editor, in-cell drop-down, edit box or combo, their
 * inner text box, combo drop-down). They parse Property='value' pairs out of query strings and
 * walk IAccessible children by name or role. They also build MSAA views of a test control. Each
 * window test calls Control.FromHandle, so a handle without a managed control in this process
 * fails every test.
 */
using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Accessibility;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using GridEXControl = Janus.Windows.GridEX.GridEX;
using EditBox = Janus.Windows.GridEX.EditControls.EditBox;
using UIComboBox = Janus.Windows.EditControls.UIComboBox;
using DropDownList = Janus.Windows.DropDownList;

namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>Window classification, accessible-tree searches and query parsing shared by the managers, providers and filters.</summary>
    internal static class Utilities
    {
        /// <summary>
        /// Technology names that tag elements and test controls; the MSAA name is the core
        /// technology these wrappers sit on.
        /// </summary>
        public const string GridEXTechnologyName = "JanusGridEX";
        public const string EditControlsTechnologyName = "JanusEditControls";
        public const string MSAATechnologyName = "MSAA";

        public static bool IsGridEX(IntPtr windowHandle)
        {
            return Control.FromHandle(windowHandle) is GridEXControl;
        }

        // The grid's in-cell editor and drop-down are windows the grid hosts.
        public static bool IsGridEXEdit(IntPtr windowHandle)
        {
            Control c = Control.FromHandle(windowHandle);
            // A text box whose parent is the grid counts as the in-cell editor.
            return c is TextBoxBase && c.Parent is GridEXControl;
        }

        public static bool IsDropDownInCell(IntPtr windowHandle)
        {
            Control c = Control.FromHandle(windowHandle);
            return c is ListBox && c.Parent is GridEXControl;
        }

        /// <summary>
        /// Edit boxes and combos are the only top-level controls the edit-controls manager treats
        /// as its own.
        /// </summary>
        public static bool IsEditBase(this IntPtr windowHandle)
        {
            Control c = Control.FromHandle(windowHandle);
            return c is EditBox || c is UIComboBox;
        }

        public static bool IsEditBaseInnerControl(this IntPtr windowHandle)
        {
            Control c = Control.FromHandle(windowHandle);
            // A text box only counts when its direct parent is an edit box or combo.
            return c is TextBoxBase && c.Parent != null && c.Parent.Handle.IsEditBase();
        }

        public static bool IsDropDownInCombo(this IntPtr windowHandle)
        {
            Control c = Control.FromHandle(windowHandle);
            // Drop-down lists parented by the grid are excluded so in-cell drop-downs go to the
            // grid.
            return c is DropDownList && !(c.Parent is GridEXControl);
        }

        public static IUITechnologyElement GetMSAAElement(this IUITechnologyElement element)
        {
            // Unwraps one level only; an element that is not a wrapper is returned as it is.
            JanusTechnologyElementBase wrapper = element as JanusTechnologyElementBase;
            return wrapper != null ? wrapper.InnerElement : element;
        }

        // Reads Property='value' out of a query such as "Name='Row3' && ControlType='Row'"; null when absent.
        public static string GetPropertyValueFromQuery(string query, string propertyName)
        {
            // The property must follow the start, &&, ; or ], so asking for Name in "ClassName='x'
            // && Name='Row3'" skips ClassName and returns Row3; matching ignores case and values
            // cannot contain a quote.
            Match m = Regex.Match(query, @"(?:^|&&|;|\])\s*" + Regex.Escape(propertyName) + @"\s*=\s*'(?<v>[^']*)'", RegexOptions.IgnoreCase);
            return m.Success ? m.Groups["v"].Value : null;
        }

        // A position (from a "RowN" query) picks the N-th row directly; otherwise the first descendant with the name.
        public static IAccessible FindAccessibleChildrenByName(IAccessible parent, int position, string name)
        {
            // Returns null on a null parent or name, which also ends the recursion for child ids
            // that are not IAccessible.
            if (parent == null || name == null)
                return null;
            if (position >= 0)
            {
                int rows = 0;
                for (int i = 1; i <= parent.accChildCount; i++)
                {
                    IAccessible child = parent.get_accChild(i) as IAccessible;
                    // Post-increment counts only Row-role children, so position 0 is the first row
                    // and position 3 the fourth; the row's name must also match, otherwise the
                    // name passes below run.
                    if (child != null && (int)child.get_accRole(0) == (int)AccessibleRole.Row && rows++ == position
                        && string.Equals(child.get_accName(0), name, StringComparison.OrdinalIgnoreCase))
                        return child;
                }
            }
            // MSAA child ids run from 1 to accChildCount; direct children are checked before any
            // depth-first descent, which passes -1 so only names count.
            for (int i = 1; i <= parent.accChildCount; i++)
            {
                IAccessible child = parent.get_accChild(i) as IAccessible;
                if (child != null && string.Equals(child.get_accName(0), name, StringComparison.OrdinalIgnoreCase))
                    return child;
            }
            for (int i = 1; i <= parent.accChildCount; i++)
            {
                IAccessible found = FindAccessibleChildrenByName(parent.get_accChild(i) as IAccessible, -1, name);
                if (found != null)
                    return found;
            }
            return null;
        }

        public static IAccessible FindAccessibleChildrenByType(IAccessible parent, AccessibleRole role)
        {
            if (parent == null)
                return null;
            // Checks direct children only and returns the first whose role matches.
            for (int i = 1; i <= parent.accChildCount; i++)
            {
                IAccessible child = parent.get_accChild(i) as IAccessible;
                if (child != null && (int)child.get_accRole(0) == (int)role)
                    return child;
            }
            return null;
        }

        // The grid itself has the keyboard on this cell (no editor open over it).
        public static bool IsCellFocusedInGrid(GridEXTableElement table, GridEXCellElement cell)
        {
            object[] native = cell.NativeElement as object[];
            IAccessible acc = native == null ? null : native[0] as IAccessible;
            // The table only has to be non-null; the answer comes from the Focused bit of the
            // cell's own accessible state.
            return table != null && acc != null && ((int)acc.get_accState(0) & (int)AccessibleStates.Focused) != 0;
        }

        public static bool IsDirectionKey(string text)
        {
            // Matches the whole text, so "{Left}" is true, "{Left}{Left}" is false, and null
            // counts as empty.
            return Regex.IsMatch(text ?? "", @"^\{(Left|Right|Up|Down|Home|End)\}$", RegexOptions.IgnoreCase);
        }

        // A copy of the control seen as an MSAA control, so the core provider answers names and descriptors.
        public static UITestControl GetCopiedMSAAControl(UITestControl control)
        {
            // The copy keeps the control's data but is tagged MSAA, so it is not bound to the live
            // element.
            UITestControl copy = new UITestControl();
            copy.CopyFrom(control);
            copy.TechnologyName = MSAATechnologyName;
            return copy;
        }

        // The MSAA control over the same accessible object, for reading and writing live values.
        public static UITestControl GetLiveMSAAControl(UITestControl control)
        {
            // Unlike the copy, this builds a new MSAA control on the same native element.
            return UITestControlFactory.FromNativeElement(control.NativeElement, MSAATechnologyName);
        }

        public static string GetEditText(IntPtr windowHandle)
        {
            // Returns null when no managed control owns the handle.
            Control c = Control.FromHandle(windowHandle);
            return c == null ? null : c.Text;
        }
    }
}
