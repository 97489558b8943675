/*
 * Exercises the Janus grid and edit UI test extension against live Windows Forms controls that a
 * disposable Host supplies: the package's service lists, the grid and edit technology managers
 * (support levels, element wrapping, parents, siblings, search and hit testing), the property
 * providers (reading and writing values, specialized classes, property names), and the action
 * filters that rewrite what a UITestActionStack records. Elements are reached either straight
 * through a manager or through Playback and UITestControlFactory, which pick the manager or
 * provider by support level. Actions and Record turn a recording into one comparable string, so
 * filter output is checked as text. Playback.IsInitialized is static; the one test that clears it
 * sets it back in a finally block.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Janus.Windows.GridEX.UITestExtension;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.WinControls;
using Xunit;
using DragAction = Microsoft.VisualStudio.TestTools.UITest.Common.DragAction;

namespace GridEXUITestExtension.Tests
{
    public class ExtensionTests
    {
        /// <summary>
        /// Each action becomes its type name without "Action", its element's type name without
        /// "Element" and the element's name, plus " = value" for a SetValueAction or " text" for a
        /// SendKeysAction, joined by "; ". For example, a SetValueAction on a GridEXCellElement
        /// named Name with value Kiwi gives "SetValue GridEXCell Name = Kiwi".
        /// </summary>
        static string Actions(UITestActionStack stack)
        {
            return string.Join("; ", stack.ToArray().Select(a => a.GetType().Name.Replace("Action", "") + " " + a.UIElement.GetType().Name.Replace("Element", "") + " " + a.UIElement.Name
                + (a is SetValueAction ? " = " + ((SetValueAction)a).Value : a is SendKeysAction ? " " + ((SendKeysAction)a).Text : "")));
        }

        /// <summary>
        /// Records the actions in order on a fresh stack. Tests check the stack's contents
        /// afterwards, not the input list, because recording can merge, rewrite or drop actions; an
        /// action that is dropped leaves Count at 0.
        /// </summary>
        static UITestActionStack Record(params UITestAction[] actions)
        {
            var stack = new UITestActionStack();
            foreach (var a in actions) stack.Record(a);
            return stack;
        }

        /// <summary>
        /// Goes through the factory by native element and technology name, so the control returned
        /// is the specialized class the chosen provider names, which is why later tests can cast it
        /// to WinGridEXCell or WinJanusComboBox.
        /// </summary>
        static UITestControl Ctl(UITechnologyElement e) { return UITestControlFactory.FromNativeElement(e.NativeElement, e.TechnologyName); }
        /// <summary>
        /// Maps an element's window handle back to its Windows Forms control, so tests can change
        /// text or a list selection directly, as a user would, before recording.
        /// </summary>
        static Control Window(IUITechnologyElement e) { return System.Windows.Forms.Control.FromHandle(e.WindowHandle); }
        static MouseAction Click(UITechnologyElement e) { return new MouseAction(MouseButtons.Left, MouseActionType.Click, Point.Empty) { UIElement = e }; }

        [Fact]
        public void Package_ServesItsManagersProvidersAndFiltersOnceEach()
        {
            var p = Host.Package;
            var managers = (UITechnologyManager[])p.GetService(typeof(UITechnologyManager));
            var providers = (UITestPropertyProvider[])p.GetService(typeof(UITestPropertyProvider));
            var filters = (UITestActionFilter[])p.GetService(typeof(UITestActionFilter));
            Assert.Equal(new[] { typeof(GridEXTechnologyManager), typeof(JanusEditTechnologyManager) }, managers.Select(m => m.GetType()));
            Assert.Equal(new[] { "JanusPropertyProvider", "JanusEditPropertyProvider" }, providers.Select(x => x.GetType().Name));
            Assert.Equal(new[] { typeof(JanusActionFilter), typeof(CellEditorFilter), typeof(CellButtonDragActionFilter), typeof(EditBoxFilters) }, filters.Select(f => f.GetType()));
            // Assert.Same requires GetService to hand back the same array on every call, so each
            // manager, provider and filter exists once per package.
            Assert.Same(managers, p.GetService(typeof(UITechnologyManager)));
            Assert.Same(providers, p.GetService(typeof(UITestPropertyProvider)));
            Assert.Same(filters, p.GetService(typeof(UITestActionFilter)));
            // A service type the package does not offer yields null rather than an empty array.
            Assert.Null(p.GetService(typeof(IServiceProvider)));
        }

        [Fact]
        public void GridManager_ClaimsTheGridWrapsItsPartsAndFindsRows()
        {
            using (var h = new Host())
            {
                var gtm = h.GridManager;
                // Only the grid's window is claimed, at level 200; the combo and the form rate 0,
                // so the grid manager never outbids the core manager for them.
                Assert.Equal(new[] { 200, 0, 0 }, new Control[] { h.Grid, h.Combo, h.Form }.Select(c => gtm.GetControlSupportLevel(c.Handle)));
                Assert.IsType<GridEXElement>(gtm.GetElementFromWindowHandle(h.Grid.Handle));
                var table = h.Table;
                Assert.IsType<GridEXTableElement>(table);
                var parts = Host.Acc(table);
                // The table's first accessible child is a column header: it has no previous
                // sibling, its next sibling is the header named "Name", and the last child has no
                // next sibling.
                var first = gtm.GetElementFromNativeElement(Host.Native(parts.GetChild(0)));
                Assert.IsType<GridEXColumnHeaderElement>(first);
                Assert.Null(gtm.GetPreviousSibling(first));
                Assert.Equal("Name", gtm.GetNextSibling(first).Name);
                Assert.Null(gtm.GetNextSibling(gtm.GetElementFromNativeElement(Host.Native(parts.GetChild(parts.GetChildCount() - 1)))));
                // Playback.Search parses the AndCondition through the table's own technology
                // manager and keeps the first element found.
                var row3 = Playback.Search(table, new AndCondition(new PropertyCondition("Name", "Row3"), new PropertyCondition("ControlType", "Row")));
                Assert.Equal("GridEXRowElement Row3", row3.GetType().Name + " " + row3.Name);
                Assert.Null(Host.Find(table, "Name", "NoSuchRow"));
                // A query on ControlType alone is expected to match nothing under the table.
                Assert.Null(Host.Find(table, "ControlType", "Row"));
                var row0 = Host.Find(table, "Name", "Row0");
                Assert.IsType<GridEXRowExpandElement>(gtm.GetElementFromNativeElement(Host.Native(Host.Acc(row0).GetChild(0))));
                var cell = Host.Find(row3, "Name", "Category");
                Assert.IsType<GridEXCellElement>(cell);
                // Compared with Equals rather than Same, since GetParent need not return the
                // instance the search gave.
                Assert.True(row3.Equals(gtm.GetParent(cell)));
                var button = h.DropDownButton(cell);
                Assert.IsType<GridEXButtonElement>(button);
                // Opening a cell's drop-down button yields the drop-down list element, while
                // opening the Name cell of row 3 yields its editor element.
                Assert.IsType<CellDropDownElement>(h.Open(button, gtm, h.Grid.Handle));
                Assert.IsType<CellEditorElement>(h.Open(h.Cell(3, "Name"), gtm, h.Grid.Handle));
            }
        }

        [Fact]
        public void GridManager_GetElementFromPoint_AnswersThePartUnderThePointElseTheGrid()
        {
            using (var h = new Host())
            {
                var gtm = h.GridManager;
                // Describes the element at a screen point as its type, its name and its parent's
                // name, such as "GridEXCellElement Name of Row2".
                Func<Point, string> at = p => { var e = gtm.GetElementFromPoint(p.X, p.Y); return e.GetType().Name + " " + e.Name + " of " + gtm.GetParent(e).Name; };
                // The middle of a part's bounds: a part at (100, 50) sized 80 by 20 gives (100 +
                // 40, 50 + 10) = (140, 60).
                Func<AccessibleObject, string> middle = a => at(a.Bounds.Location + new Size(a.Bounds.Width / 2, a.Bounds.Height / 2));
                var row0 = Host.Acc(Host.Find(h.Table, "Name", "Row0"));
                Assert.Equal("GridEXCellElement Name of Row2", middle(Host.Acc(h.Cell(2, "Name"))));
                Assert.Equal("GridEXColumnHeaderElement Aisle of Table", middle(Host.Acc(h.Table).GetChild(2)));
                Assert.Equal("GridEXRowElement Row0 of Table", middle(row0));
                Assert.Equal("GridEXRowExpandElement ExpandButton of Row0", middle(row0.GetChild(0)));
                // A point 4 pixels inside the grid's bottom-right client corner is covered by no
                // part, so the grid element itself is answered.
                var empty = h.Grid.PointToScreen(new Point(h.Grid.ClientSize.Width - 4, h.Grid.ClientSize.Height - 4));
                Assert.IsType<GridEXElement>(gtm.GetElementFromPoint(empty.X, empty.Y));
            }
        }

        [Fact]
        public void GridManager_AsksMsaaForTheParentOfAForeignElementAndSearchesOnlyUnderItsOwn()
        {
            using (var h = new Host())
            {
                var gtm = h.GridManager;
                var msaa = Playback.GetCoreTechnologyManager("MSAA");
                h.Open(h.Cell(3, "Name"), gtm, h.Grid.Handle);
                // The MSAA element of the grid's editing window belongs to another technology, yet
                // the grid manager still maps its parent to the Name cell being edited.
                var editor = msaa.GetElementFromWindowHandle(h.Grid.EditingControl.Handle);
                Assert.Equal("GridEXCellElement Name", gtm.GetParent(editor).GetType().Name + " " + gtm.GetParent(editor).Name);
                // The form's MSAA element lies outside the grid, so the grid manager gives no
                // parent for it.
                Assert.Null(gtm.GetParent(msaa.GetElementFromWindowHandle(h.Form.Handle)));
                object cookie;
                gtm.ParseQueryId("Name='Row3'", out cookie);
                // The search root is the table's MSAA element, not a grid element, so the grid
                // manager finds nothing even though a Row3 exists.
                Assert.Null(gtm.Search(cookie, (UITechnologyElement)msaa.GetElementFromNativeElement(h.Table.NativeElement), 1));
            }
        }

        [Fact]
        public void EditManager_ClaimsEditWindowsWrapsEachPartOnceAndFindsThemBySearch()
        {
            using (var h = new Host())
            {
                var etm = h.EditManager;
                var msaa = Playback.GetCoreTechnologyManager("MSAA");
                // The edit manager claims both the edit box and the combo window at 200 and rates
                // the grid 0.
                Assert.Equal(new[] { 200, 200, 0 }, new Control[] { h.Edit, h.Combo, h.Grid }.Select(c => etm.GetControlSupportLevel(c.Handle)));
                var edit = h.EditBox(0);
                var button = h.EditBox(1);
                var combo = h.ComboPart;
                Assert.IsType<JanusEditElement>(edit);
                Assert.IsType<JanusEditBoxButton>(button);
                Assert.IsType<JanusEditElement>(combo);
                // Assert.Same shows each part is wrapped once and the same element is handed back
                // on later requests.
                Assert.Same(edit, h.EditBox(0));
                Assert.Same(combo, h.ComboPart);
                int level;
                // Converting the edit window's MSAA element gives a container whose Edit child is
                // the inner text box, and that text box's parent is the same edit element found
                // before.
                var box = (UITechnologyElement)etm.ConvertToThisTechnology(msaa.GetElementFromWindowHandle(h.Edit.Handle), out level);
                Assert.IsType<JanusEditContainer>(box);
                var inner = Host.Find(box, "ControlType", "Edit");
                Assert.IsType<EditInnerTextBoxElement>(inner);
                Assert.Same(edit, etm.GetParent(inner));
                Assert.Same(button, Host.Find(edit, "ControlType", "Button"));
                var comboBox = (UITechnologyElement)etm.ConvertToThisTechnology(msaa.GetElementFromWindowHandle(h.Combo.Handle), out level);
                Assert.Same(combo, Host.Find(comboBox, "ControlType", "ComboBox"));
                // The combo container's first child, enumerated with no filter, has the ComboBox
                // control type.
                var children = etm.GetChildren(comboBox, null);
                Assert.True(children.MoveNext());
                Assert.Equal("ComboBox", ((IUITechnologyElement)children.Current).ControlTypeName);
                Assert.Null(Host.Find(box, "ControlType", "List"));
                // The form is not an edit window, so whatever the edit manager returns for it is
                // not a JanusEditElement.
                Assert.IsNotType<JanusEditElement>(etm.GetElementFromWindowHandle(h.Form.Handle));
            }
        }

        [Fact]
        public void PropertyProviders_ReadAndWriteValuesAndMapControlClasses()
        {
            using (var h = new Host())
            {
                var grid = h.Providers[0];
                var edits = h.Providers[1];
                var cell = Ctl(h.Cell(3, "Name"));
                var combo = Ctl(h.ComboPart);
                var edit = Ctl(h.EditBox(0));
                // The Name cell of grid row 3 starts as "Plum"; the value written through the
                // provider shows up in Rows[3].Cells[1], so the Name column is cell index 1.
                Assert.Equal("Plum", grid.GetPropertyValue(cell, "Value"));
                grid.SetPropertyValue(cell, "Value", "Fig");
                Assert.Equal("Fig", h.Grid.Rows[3].Cells[1].FormattedValue);
                Assert.Equal("Fruit", edits.GetPropertyValue(combo, "Value"));
                edits.SetPropertyValue(combo, "Value", "Dairy");
                Assert.Equal("Dairy", h.Combo.Text);
                Assert.Equal("first", edits.GetPropertyValue(edit, "Text"));
                edits.SetPropertyValue(edit, "Text", "typed");
                Assert.Equal("typed", h.Edit.Text);
                var row = Ctl(Host.Find(h.Table, "Name", "Row3"));
                Assert.Equal(new[] { typeof(WinGridEXCell), typeof(WinGridEXRow), typeof(WinGridEXTable) }, new[] { cell, row, Ctl(h.Table) }.Select(grid.GetSpecializedClass));
                Assert.Equal(typeof(WinGridEXCell.PropertyNames), grid.GetPropertyNamesClassType(cell));
                Assert.Equal(new[] { typeof(WinJanusComboBox), typeof(WinJanusEdit), typeof(WinJanusEditButton) }, new[] { combo, edit, Ctl(h.EditBox(1)) }.Select(edits.GetSpecializedClass));
                Assert.Equal(typeof(WinJanusComboBox.PropertyNames), edits.GetPropertyNamesClassType(combo));
                // The grid provider rates a combo part 0 and throws NotSupportedException when
                // asked for its class, which UITestControlFactory.FromElement catches before
                // falling back to a plain UITestControl.
                Assert.Equal(0, grid.GetControlSupportLevel(combo));
                Assert.Throws<NotSupportedException>(() => grid.GetSpecializedClass(combo));
            }
        }

        [Fact]
        public void PropertyProviders_HandStandardPropertiesBackAndNameWhatSetValueRecords()
        {
            using (var h = new Host())
            {
                var grid = h.Providers[0];
                var edits = h.Providers[1];
                var cell = Ctl(h.Cell(3, "Name"));
                var combo = Ctl(h.ComboPart);
                var edit = Ctl(h.EditBox(0));
                // The grid provider refuses the standard Name property; UITestControl.GetProperty
                // catches the NotSupportedException and answers from the element itself.
                Assert.Throws<NotSupportedException>(() => grid.GetPropertyValue(cell, "Name"));
                Assert.Equal("Name", cell.GetProperty("Name"));
                // Only the combo part lists Value among its properties, described as readable and
                // writable; the plain edit box does not list it.
                Assert.Contains("Value", edits.GetPropertyNames(combo));
                Assert.DoesNotContain("Value", edits.GetPropertyNames(edit));
                Assert.Equal(UITestPropertyAttributes.Readable | UITestPropertyAttributes.Writable, edits.GetPropertyDescriptor(combo, "Value").Attributes);
                var set = new SetValueAction(null, "x");
                // A SetValueAction records the Value property for a cell and a combo part but Text
                // for an edit box.
                Assert.Equal(new[] { "Value", "Value", "Text" }, new[] { grid.GetPropertyForAction(cell, set), edits.GetPropertyForAction(combo, set), edits.GetPropertyForAction(edit, set) });
                // The flag is static and shared by every test, so it is restored in finally even
                // if an assertion fails; while it is clear, the grid provider throws and the edit
                // provider answers null.
                Playback.IsInitialized = false;
                try
                {
                    Assert.Throws<InvalidOperationException>(() => grid.GetPropertyNames(cell));
                    Assert.Null(edits.GetPropertyNames(edit));
                }
                finally { Playback.IsInitialized = true; }
            }
        }

        [Fact]
        public void Filters_CollapseCellEditorTypingAndResendKeysToTheCell()
        {
            using (var h = new Host())
            {
                var editor = h.Open(h.Cell(3, "Name"), h.GridManager, h.Grid.Handle);
                var stack = new UITestActionStack();
                // The editing control's text is set before each SendKeys is recorded, so the two
                // typings collapse into a single SetValue of the whole text "Kiwi", moved from the
                // editor onto the cell.
                h.Grid.EditingControl.Text = "Ki";
                stack.Record(new SendKeysAction(editor) { Text = "Ki" });
                h.Grid.EditingControl.Text = "Kiwi";
                stack.Record(new SendKeysAction(editor) { Text = "wi" });
                Assert.Equal("SetValue GridEXCell Name = Kiwi", Actions(stack));
                // Enter, Escape and Tab pass through unchanged on the cell, while Left becomes
                // "+{TAB}" and Right becomes "{TAB}".
                stack = Record(new[] { "{Enter}", "{Escape}", "{Tab}", "{Left}", "{Right}" }.Select(k => (UITestAction)new SendKeysAction(editor) { Text = k }).ToArray());
                Assert.Equal("SendKeys GridEXCell Name {Enter}; SendKeys GridEXCell Name {Escape}; SendKeys GridEXCell Name {Tab}; "
                    + "SendKeys GridEXCell Name +{TAB}; SendKeys GridEXCell Name {TAB}", Actions(stack));
            }
        }

        [Fact]
        public void Filters_WhenTheGridHasFocusOnTheCell_EnterRecordsTheValueAndDirectionKeysAreDropped()
        {
            using (var h = new Host())
            {
                var editor = h.Open(h.Cell(3, "Name"), h.GridManager, h.Grid.Handle);
                // Editing ends and the grid takes focus; DoEvents lets the focus change take
                // effect before recording.
                h.Grid.EndEdit();
                h.Grid.Focus();
                Application.DoEvents();
                // With the grid focused on the cell, Enter records the cell's current value
                // "Plum", and Left is dropped, leaving the stack empty.
                Assert.Equal("SetValue GridEXCell Name = Plum", Actions(Record(new SendKeysAction(editor) { Text = "{Enter}" })));
                Assert.Equal(0, Record(new SendKeysAction(editor) { Text = "{Left}" }).Count);
            }
        }

        [Fact]
        public void Filters_TurnCellEditorStatesIntoCellValues()
        {
            using (var h = new Host())
            {
                var editor = h.Open(h.Cell(3, "Name"), h.GridManager, h.Grid.Handle);
                var stack = Record(new SetStateAction(editor, ControlStates.Checked), new SetStateAction(editor, ControlStates.Indeterminate), new SetStateAction(editor, ControlStates.None));
                // Checked, Indeterminate and None on the editor become the cell values "True",
                // "{Null}" and "False".
                Assert.Equal(new[] { "True", "{Null}", "False" }, stack.ToArray().Select(a => ((SetValueAction)a).Value));
            }
        }

        [Fact]
        public void Filters_TurnCellDropDownGesturesIntoAClickAndTheCellValue()
        {
            using (var h = new Host())
            {
                var cell = h.Cell(3, "Category");
                var button = h.DropDownButton(cell);
                var list = h.Open(button, h.GridManager, h.Grid.Handle);
                ((ListBox)Window(list)).SelectedIndex = 1;
                Assert.Equal("Mouse GridEXButton DropDownButton; SetValue GridEXCell Category = Vegetable",
                    Actions(Record(new DragDropAction(button, MouseButtons.Left, Point.Empty, list))));
                Assert.Equal("Mouse GridEXButton DropDownButton", Actions(Record(new DragAction(button, MouseButtons.Left, Point.Empty))));
                // A click on the list followed by a drag within it leaves only the SetValue for
                // the cell.
                Assert.Equal("SetValue GridEXCell Category = Vegetable", Actions(Record(Click(list), new DragDropAction(list, MouseButtons.Left, Point.Empty, list))));
            }
        }

        [Fact]
        public void Filters_MoveInnerTextBoxActionsToTheEditBoxAndRecordComboDropDownClicks()
        {
            using (var h = new Host())
            {
                int level;
                var box = (UITechnologyElement)h.EditManager.ConvertToThisTechnology(Playback.GetCoreTechnologyManager("MSAA").GetElementFromWindowHandle(h.Edit.Handle), out level);
                var inner = Host.Find(box, "ControlType", "Edit");
                // The click and the typing on the inner text box are recorded against the
                // JanusEdit element named "edit", the typing collapsed into the full text
                // "second", while Tab passes through.
                var stack = Record(Click(inner));
                Window(inner).Text = "sec";
                stack.Record(new SendKeysAction(inner) { Text = "sec" });
                Window(inner).Text = "second";
                stack.Record(new SendKeysAction(inner) { Text = "ond" });
                stack.Record(new SendKeysAction(inner) { Text = "{Tab}" });
                Assert.Equal("SetValue JanusEdit edit = second; SendKeys JanusEdit edit {Tab}", Actions(stack));
                var list = h.Open(h.ComboPart, h.EditManager, h.Form.Handle);
                Assert.IsType<ComboDropDownElement>(list);
                ((ListBox)Window(list)).SelectedIndex = 2;
                Assert.Equal("SetValue JanusEdit combo = Dairy", Actions(Record(Click(list))));
                // Drags within the list and from the edit button onto the box record nothing.
                Assert.Equal(0, Record(new DragDropAction(list, MouseButtons.Left, Point.Empty, list), new DragDropAction(h.EditBox(1), MouseButtons.Left, Point.Empty, box)).Count);
            }
        }

        [Fact]
        public void Playback_SetsAndReadsComboAndCellValuesOnTheForm()
        {
            using (var h = new Host())
            {
                var combo = (WinJanusComboBox)Ctl(h.ComboPart);
                var cell = (WinGridEXCell)Ctl(h.Cell(3, "Name"));
                combo.Value = "Vegetable";
                // Values set through the specialized controls' properties reach the combo's text,
                // the grid cell's formatted value and the bound data, where grid row 3 corresponds
                // to data row 2.
                cell.Value = "Mango";
                Assert.Equal("Vegetable", h.Combo.Text);
                Assert.Equal("Vegetable", combo.Value);
                Assert.Equal("Mango", h.Grid.Rows[3].Cells[1].FormattedValue);
                Assert.Equal("Mango", h.Data.Rows[2]["Name"]);
                Assert.Equal("Mango", cell.Value);
            }
        }
    }
}
