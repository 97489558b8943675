/*
 * Builds a Windows Forms fixture around a grouped GridEX, a combo box and an edit box, and exposes
 * helpers that turn their accessible objects into UI test elements through the loaded extension
 * package. Grid lookups start at the table, which is the grid's first accessible child, then go to
 * a row named "Row" plus an index, then to a cell named after its column. Native wraps an
 * AccessibleObject in the array shape that GetElementFromNativeElement takes, and Acc unwraps
 * element 0 of that array again. The static constructor runs once, before the first instance is
 * built.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Janus.Windows.EditControls;
using Janus.Windows.GridEX;
using Janus.Windows.GridEX.EditControls;
using Janus.Windows.GridEX.UITestExtension;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.Msaa;

namespace GridEXUITestExtension.Tests
{
    // A form with a GridEX grouped by Aisle (Row0 group A, Row1-3 Apple, Pear, Plum), a Janus combo and
    // an edit box; the extension package is loaded once through the host stand-in.
    sealed class Host : IDisposable
    {
        public static readonly UITestExtensionPackage Package;
        /// <summary>
        /// Playback.Initialize has to run before LoadExtensions, and Single throws unless the
        /// assembly yields exactly one package.
        /// </summary>
        static Host()
        {
            Playback.Initialize();
            Package = Playback.LoadExtensions(typeof(GridEXTechnologyManager).Assembly).Single();
        }

        public readonly DataTable Data = new DataTable("Products");
        public readonly Form Form = new Form { ClientSize = new Size(560, 330) };
        public readonly GridEX Grid = new GridEX { Name = "grid", Bounds = new Rectangle(8, 8, 544, 250) };
        public readonly UIComboBox Combo = new UIComboBox { Name = "combo", Bounds = new Rectangle(8, 270, 160, 21) };
        public readonly EditBox Edit = new EditBox { Name = "edit", Bounds = new Rectangle(180, 270, 160, 21), Text = "first" };

        public Host()
        {
            // Category is typed int so that its stored values match the integer keys of the value
            // list added below.
            Data.Columns.Add("Id", typeof(int)); Data.Columns.Add("Name"); Data.Columns.Add("Aisle"); Data.Columns.Add("Category", typeof(int));
            Data.Rows.Add(1, "Apple", "A", 1); Data.Rows.Add(2, "Pear", "A", 1); Data.Rows.Add(3, "Plum", "A", 1);
            Data.Rows.Add(4, "Leek", "B", 2); Data.Rows.Add(5, "Kale", "B", 2);
            Combo.Items.AddRange(new object[] { "Fruit", "Vegetable", "Dairy" });
            Combo.SelectedIndex = 0;
            Form.Controls.AddRange(new Control[] { Grid, Combo, Edit });
            // The Category and Aisle column lookups come after this binding.
            Grid.SetDataBinding(Data, "");
            var category = Grid.RootTable.Columns["Category"];
            category.HasValueList = true;
            // The value list maps stored keys to display text, so a Category of 1 shows as
            // "Fruit".
            category.ValueList.Add(1, "Fruit");
            category.ValueList.Add(2, "Vegetable");
            // Grouping puts group header rows among the data rows, which is why row names count
            // the headers.
            Grid.RootTable.Groups.Add(new GridEXGroup(Grid.RootTable.Columns["Aisle"]));
            Form.Show();
            // Pumping messages lets the shown form create and lay out its controls before tests
            // query them.
            Application.DoEvents();
        }

        public UITechnologyManager GridManager => Playback.GetTechnologyManager(Grid.Handle);
        public UITechnologyManager EditManager => Playback.GetTechnologyManager(Edit.Handle);
        public UITestPropertyProvider[] Providers => (UITestPropertyProvider[])Package.GetService(typeof(UITestPropertyProvider));

        public static object[] Native(AccessibleObject a) { return new object[] { AccessibleAdapter.For(a), 0 }; }
        public static AccessibleObject Acc(IUITechnologyElement e) { return ((AccessibleAdapter)((object[])e.NativeElement)[0]).Accessible; }
        public static UITechnologyElement Find(UITechnologyElement parent, string property, string value) { return Playback.Search(parent, new PropertyCondition(property, value)); }

        public UITechnologyElement Table => (UITechnologyElement)GridManager.GetElementFromNativeElement(Native(Grid.AccessibilityObject.GetChild(0)));
        /// <summary>
        /// For example, Cell(1, "Name") finds "Row1" under Table and then the child named "Name"
        /// inside that row.
        /// </summary>
        public UITechnologyElement Cell(int row, string column) { return Find(Find(Table, "Name", "Row" + row), "Name", column); }
        /// <summary>
        /// The drop-down button is taken as the cell's first accessible child and is resolved
        /// through the grid's manager.
        /// </summary>
        public UITechnologyElement DropDownButton(UITechnologyElement cell) { return (UITechnologyElement)GridManager.GetElementFromNativeElement(Native(Acc(cell).GetChild(0))); }

        public UITechnologyElement Open(UITechnologyElement element, UITechnologyManager manager, IntPtr window)
        {
            // The default action is run through the adapter, and DoEvents lets the resulting
            // editor open and take focus before the focused element is read.
            AccessibleAdapter.For(Acc(element)).accDoDefaultAction(0);
            Application.DoEvents();
            return (UITechnologyElement)manager.GetFocusedElement(window);
        }

        public UITechnologyElement EditBox(int part) { return (UITechnologyElement)EditManager.GetElementFromNativeElement(Native(Edit.AccessibilityObject.GetChild(part))); }
        /// <summary>
        /// Resolved through EditManager, the edit box's manager, rather than the grid's.
        /// </summary>
        public UITechnologyElement ComboPart => (UITechnologyElement)EditManager.GetElementFromNativeElement(Native(Combo.AccessibilityObject.GetChild(0)));

        /// <summary>
        /// Disposing the form also disposes the grid, combo and edit box added to its Controls.
        /// </summary>
        public void Dispose() { Form.Dispose(); }
    }
}
