// Does the Coded UI host's part for the GridEX extension: opens a form with a bound GridEX, a Janus
// combo and an edit box, loads the extension package through the host stand-in and runs its jobs.
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Janus.Windows.EditControls;
using Janus.Windows.GridEX;
using Janus.Windows.GridEX.EditControls;
using Janus.Windows.GridEX.UITestExtension;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.Msaa;
using Microsoft.VisualStudio.TestTools.UITesting.WinControls;

/// <summary>
/// Builds a form with a GridEX bound to a five-row product table grouped by Aisle, plus a
/// UIComboBox and an EditBox. It then loads the extension assembly into Coded UI playback and runs
/// six numbered jobs, printing each result through Say as "job: text". The jobs share state and
/// must run in order: elements found in jobs 2 and 3 are reused by the property providers, the
/// recorded action stacks and the playback control classes. Native wraps an accessible object in
/// the object[] shape that Adapter unwraps from an element's NativeElement. Playback.Cleanup runs
/// last; given a seconds argument, the form stays open that long first.
/// </summary>
static class Program
{
    /// <summary>
    /// Pairs the adapter with MSAA child id 0, so the element stands for the accessible object
    /// itself rather than one of its simple children.
    /// </summary>
    static object[] Native(AccessibleObject a) { return new object[] { AccessibleAdapter.For(a), 0 }; }
    /// <summary>
    /// Inverse of Native; throws InvalidCastException when NativeElement is not an object[] whose
    /// first item is an adapter.
    /// </summary>
    static AccessibleAdapter Adapter(IUITechnologyElement e) { return (AccessibleAdapter)((object[])e.NativeElement)[0]; }
    /// <summary>
    /// Formats null as "null", a technology element as its type name and quoted Name (for example
    /// "TypeName 'Row3'"), and anything else with ToString.
    /// </summary>
    static string Show(object e) { return e == null ? "null" : e is IUITechnologyElement ? e.GetType().Name + " '" + ((IUITechnologyElement)e).Name + "'" : e.ToString(); }
    static IQueryCondition Query(string property, string value) { return new PropertyCondition(property, value); }
    /// <summary>
    /// Runs the element's default action, then returns whatever element has focus in the window,
    /// which is how the editor or drop-down that the action opened is reached.
    /// </summary>
    static UITechnologyElement Open(IUITechnologyElement e, UITechnologyManager manager, IntPtr window)
    {
        Adapter(e).accDoDefaultAction(0);
        return (UITechnologyElement)manager.GetFocusedElement(window);
    }
    /// <summary>
    /// Lists the actions in ToArray order as TypeName(element), adding the Value of a
    /// SetValueAction or the Text of a SendKeysAction, so the effect of the filters on the stack
    /// can be read.
    /// </summary>
    static string Stack(UITestActionStack s)
    {
        return string.Join(", ", s.ToArray().Select(a => a.GetType().Name + "(" + Show(a.UIElement)
            + (a is SetValueAction ? ", " + ((SetValueAction)a).Value : a is SendKeysAction ? ", " + ((SendKeysAction)a).Text : "") + ")"));
    }
    static void Say(string job, string text) { Console.WriteLine(job + ": " + text); }

    /// <summary>
    /// Windows Forms and the COM accessibility calls need a single-threaded apartment.
    /// </summary>
    [STAThread]
    static void Main(string[] args)
    {
        var data = new DataTable("Products");
        data.Columns.Add("Id", typeof(int));
        data.Columns.Add("Name", typeof(string));
        data.Columns.Add("Aisle", typeof(string));
        data.Columns.Add("Category", typeof(int));
        // Three aisle-A rows in category 1 and two aisle-B rows in category 2; the later jobs read
        // grid row 3 against data row 2 (Plum).
        data.Rows.Add(1, "Apple", "A", 1); data.Rows.Add(2, "Pear", "A", 1); data.Rows.Add(3, "Plum", "A", 1);
        data.Rows.Add(4, "Leek", "B", 2); data.Rows.Add(5, "Kale", "B", 2);

        var form = new Form { Text = "GridEX UITest extension example", ClientSize = new Size(560, 330) };
        var grid = new GridEX { Name = "gridProducts", Bounds = new Rectangle(8, 8, 544, 250) };
        var combo = new UIComboBox { Name = "comboCategory", Bounds = new Rectangle(8, 270, 160, 21) };
        var edit = new EditBox { Name = "editNotes", Bounds = new Rectangle(180, 270, 160, 21), Text = "first" };
        combo.Items.AddRange(new object[] { "Fruit", "Vegetable", "Dairy" });
        // Starts the combo on Fruit, the value job 4 reads first.
        combo.SelectedIndex = 0;
        form.Controls.AddRange(new Control[] { grid, combo, edit });
        grid.SetDataBinding(data, "");
        var category = grid.RootTable.Columns["Category"];
        // Maps stored Category values 1 and 2 to Fruit and Vegetable; no entry exists for Dairy.
        category.HasValueList = true;
        category.ValueList.Add(1, "Fruit");
        category.ValueList.Add(2, "Vegetable");
        grid.RootTable.Groups.Add(new GridEXGroup(grid.RootTable.Columns["Aisle"]));
        // Shows the form and pumps pending messages so the windows exist before any handle or
        // accessibility call.
        form.Show();
        Application.DoEvents();

        // Playback must be initialized before loading extensions; Single throws unless the
        // assembly yields exactly one package.
        Playback.Initialize();
        var package = Playback.LoadExtensions(typeof(GridEXTechnologyManager).Assembly).Single();
        // The core MSAA manager supplies the raw window elements that job 3 converts.
        var msaa = Playback.GetCoreTechnologyManager("MSAA");

        // 1. Registration
        var managers = (UITechnologyManager[])package.GetService(typeof(UITechnologyManager));
        var providers = (UITestPropertyProvider[])package.GetService(typeof(UITestPropertyProvider));
        var filters = (UITestActionFilter[])package.GetService(typeof(UITestActionFilter));
        // The casts just above throw if GetService returns another array type for these services.
        Say("1", package.PackageName + ": managers [" + string.Join(", ", managers.Select(m => m.GetType().Name))
            + "], providers [" + string.Join(", ", providers.Select(p => p.GetType().Name))
            + "], filters [" + string.Join(", ", filters.Select(f => f.Name)) + "]");
        // Compares array references, so it prints true only when the package hands back the same
        // arrays each time; the last part shows what an unregistered service type returns.
        Say("1", "same instances on a second call: " + (managers == package.GetService(typeof(UITechnologyManager))
            && providers == package.GetService(typeof(UITestPropertyProvider)) && filters == package.GetService(typeof(UITestActionFilter)))
            + "; other service: " + Show(package.GetService(typeof(IServiceProvider))));

        // 2. GridEX technology manager
        var gtm = Playback.GetTechnologyManager(grid.Handle);
        Say("2", gtm.TechnologyName + " rates the grid " + gtm.GetControlSupportLevel(grid.Handle) + ", the combo "
            + gtm.GetControlSupportLevel(combo.Handle) + ", the form " + gtm.GetControlSupportLevel(form.Handle));
        // The grid's first accessible child is wrapped as the table that the row searches start
        // from.
        var table = (UITechnologyElement)gtm.GetElementFromNativeElement(Native(grid.AccessibilityObject.GetChild(0)));
        var row0 = Playback.Search(table, new AndCondition(Query("Name", "Row0"), Query("ControlType", "Row")));
        var row3 = Playback.Search(table, new AndCondition(Query("Name", "Row3"), Query("ControlType", "Row")));
        var cell = Playback.Search(row3, new AndCondition(Query("Name", "Name"), Query("ControlType", "Cell")));
        // Searches by Name alone, without a ControlType condition.
        var categoryCell = Playback.Search(row3, Query("Name", "Category"));
        // The drop-down button is the Category cell's first accessible child; the header is the
        // table's first child.
        var button = gtm.GetElementFromNativeElement(Native(Adapter(categoryCell).Accessible.GetChild(0)));
        var header = gtm.GetElementFromNativeElement(Native(Adapter(table).Accessible.GetChild(0)));
        Say("2", "grid " + Show(gtm.GetElementFromWindowHandle(grid.Handle)) + ", table " + Show(table) + ", header " + Show(header));
        // The NoSuchRow search shows what Search yields on a miss.
        Say("2", "Search Row3: " + Show(row3) + "; Search NoSuchRow: " + Show(Playback.Search(table, Query("Name", "NoSuchRow"))));
        Say("2", "cell " + Show(cell) + " (parent " + Show(gtm.GetParent(cell)) + "), Row0's "
            + Show(gtm.GetElementFromNativeElement(Native(Adapter(row0).Accessible.GetChild(0)))) + ", Category's " + Show(button));
        int x, y, w, h;
        cell.GetBoundingRectangle(out x, out y, out w, out h);
        // Aims at the cell's centre; for example x 100 and width 80 give 140.
        var atPoint = gtm.GetElementFromPoint(x + w / 2, y + h / 2);
        Say("2", "element at the middle of Row3's Name cell: " + Show(atPoint) + " (parent " + Show(gtm.GetParent(atPoint)) + ")");
        var editor = Open(cell, gtm, grid.Handle);
        // Opens the editor first and then the Category drop-down; the next line hides the
        // drop-down and assumes its window is a ListBox.
        var cellDropDown = Open(button, gtm, grid.Handle);
        Say("2", "cell editor " + Show(editor) + " (parent " + Show(gtm.GetParent(editor)) + "), cell drop-down " + Show(cellDropDown));
        ((ListBox)Control.FromHandle(cellDropDown.WindowHandle)).Visible = false;

        // 3. Edit technology manager
        var etm = Playback.GetTechnologyManager(edit.Handle);
        int level;
        // The out level is overwritten by the second call and never read.
        var box = etm.ConvertToThisTechnology(msaa.GetElementFromWindowHandle(edit.Handle), out level);
        var comboBox = etm.ConvertToThisTechnology(msaa.GetElementFromWindowHandle(combo.Handle), out level);
        Say("3", etm.TechnologyName + " rates the edit box " + etm.GetControlSupportLevel(edit.Handle) + ", the combo "
            + etm.GetControlSupportLevel(combo.Handle) + ", the grid " + etm.GetControlSupportLevel(grid.Handle) + "; windows: " + Show(box) + ", " + Show(comboBox));
        var editEl = etm.GetElementFromNativeElement(Native(edit.AccessibilityObject.GetChild(0)));
        var comboEl = Playback.Search((UITechnologyElement)comboBox, Query("ControlType", "ComboBox"));
        var editButton = Playback.Search((UITechnologyElement)editEl, Query("ControlType", "Button"));
        // Reference equality holds only if the manager hands back the same wrapper for the same
        // native element.
        Say("3", "edit " + Show(editEl) + ", combo " + Show(comboEl) + ", button " + Show(editButton) + "; same wrapper again: "
            + (editEl == etm.GetElementFromNativeElement(editEl.NativeElement) && comboEl == etm.GetElementFromNativeElement(comboEl.NativeElement)
               && editButton == etm.GetElementFromNativeElement(editButton.NativeElement)));
        // Finds the edit box's inner text box, which job 5 records clicks and keys on.
        var inner = Playback.Search((UITechnologyElement)box, Query("ControlType", "Edit"));
        Say("3", "Search Edit: " + Show(inner) + " (parent " + Show(etm.GetParent(inner)) + ")");

        // 4. Property providers
        var cellCtl = UITestControlFactory.FromNativeElement(cell.NativeElement, gtm.TechnologyName);
        var comboCtl = UITestControlFactory.FromNativeElement(comboEl.NativeElement, etm.TechnologyName);
        var editCtl = UITestControlFactory.FromNativeElement(editEl.NativeElement, etm.TechnologyName);
        var buttonCtl = UITestControlFactory.FromNativeElement(editButton.NativeElement, etm.TechnologyName);
        // Ends the edit opened in job 2 before the provider reads and writes the cell.
        grid.EndEdit();
        // Relies on the registration order, with the grid provider first in the array and the
        // edit-controls provider second.
        Say("4", "cell Value " + providers[0].GetPropertyValue(cellCtl, "Value"));
        providers[0].SetPropertyValue(cellCtl, "Value", "Fig");
        // Cell 1 is the Name column; the grid and data readings should agree after the set.
        Say("4", "cell Value set to Fig: grid shows " + grid.Rows[3].Cells[1].FormattedValue + ", data " + data.Rows[2]["Name"]);
        Say("4", "combo Value " + providers[1].GetPropertyValue(comboCtl, "Value") + ", edit Text " + providers[1].GetPropertyValue(editCtl, "Text"));
        providers[1].SetPropertyValue(comboCtl, "Value", "Vegetable");
        providers[1].SetPropertyValue(editCtl, "Text", "typed");
        Say("4", "combo Value set to Vegetable: combo shows " + combo.Text + "; edit Text set to typed: edit box shows " + edit.Text);
        // Covers the grid window, table, row, cell, header, drop-down button, combo, edit and edit
        // button; each control gets its provider from playback.
        foreach (var c in new[] { UITestControlFactory.FromWindowHandle(grid.Handle), UITestControlFactory.FromNativeElement(table.NativeElement, gtm.TechnologyName),
            UITestControlFactory.FromNativeElement(row3.NativeElement, gtm.TechnologyName), cellCtl, UITestControlFactory.FromNativeElement(header.NativeElement, gtm.TechnologyName),
            UITestControlFactory.FromNativeElement(button.NativeElement, gtm.TechnologyName), comboCtl, editCtl, buttonCtl })
        {
            var p = Playback.GetPropertyProvider(c);
            Say("4", c.ControlType + " -> " + p.GetSpecializedClass(c).Name + ", " + p.GetPropertyNamesClassType(c).FullName);
        }
        string refused;
        // Only NotSupportedException is caught, so any other failure from a provider refusing a
        // foreign control still propagates.
        try { refused = providers[0].GetSpecializedClass(comboCtl).Name; } catch (NotSupportedException) { refused = "NotSupportedException"; }
        Say("4", "grid provider on the combo: level " + providers[0].GetControlSupportLevel(comboCtl) + ", specialized class " + refused);

        // 5. Action filters on recorded action stacks
        editor = Open(cell, gtm, grid.Handle);
        // A fresh stack for each case keeps the filters working only on that case's actions.
        var stack = new UITestActionStack();
        // The editor text is set before each record, as real typing would have left it.
        grid.EditingControl.Text = "Ki";
        stack.Record(new SendKeysAction(editor) { Text = "Ki" });
        grid.EditingControl.Text = "Kiwi";
        stack.Record(new SendKeysAction(editor) { Text = "wi" });
        Say("5", "typing Ki, wi into the cell editor: " + Stack(stack));
        stack = new UITestActionStack();
        // Records the five navigation and commit keys separately so the stack shows which of them
        // survive.
        foreach (var key in new[] { "{Enter}", "{Escape}", "{Tab}", "{Left}", "{Right}" })
            stack.Record(new SendKeysAction(editor) { Text = key });
        Say("5", "Enter, Escape, Tab, Left, Right in the cell editor: " + Stack(stack));
        // Closes the cell editor before opening the drop-down.
        grid.EndEdit();
        cellDropDown = Open(button, gtm, grid.Handle);
        ((ListBox)Control.FromHandle(cellDropDown.WindowHandle)).SelectedIndex = 1;
        stack = new UITestActionStack();
        // Drags from point (4, 4) on the drop-down button into the open list, where index 1 was
        // just selected.
        stack.Record(new DragDropAction((UITechnologyElement)button, MouseButtons.Left, new Point(4, 4), cellDropDown));
        Say("5", "drag from Category's drop-down button into its list: " + Stack(stack));
        stack = new UITestActionStack();
        // MouseAction gets its element through the initializer because this constructor takes
        // none.
        stack.Record(new MouseAction(MouseButtons.Left, MouseActionType.Click, new Point(4, 4)) { UIElement = (UITechnologyElement)inner });
        var innerBox = Control.FromHandle(inner.WindowHandle);
        innerBox.Text = "sec";
        stack.Record(new SendKeysAction((UITechnologyElement)inner) { Text = "sec" });
        innerBox.Text = "second";
        stack.Record(new SendKeysAction((UITechnologyElement)inner) { Text = "ond" });
        stack.Record(new SendKeysAction((UITechnologyElement)inner) { Text = "{Enter}" });
        Say("5", "click, typing sec, ond, Enter in the edit box's inner text box: " + Stack(stack));
        // Uses the form's window because the combo's drop-down is not hosted by the grid; index 2
        // selects Dairy.
        var comboDropDown = Open(comboEl, etm, form.Handle);
        ((ListBox)Control.FromHandle(comboDropDown.WindowHandle)).SelectedIndex = 2;
        stack = new UITestActionStack();
        stack.Record(new MouseAction(MouseButtons.Left, MouseActionType.Click, new Point(4, 4)) { UIElement = comboDropDown });
        Say("5", "click on Dairy in " + Show(comboDropDown) + ": " + Stack(stack));

        // 6. Playback through the control classes
        var comboPlay = (WinJanusComboBox)UITestControlFactory.FromNativeElement(comboEl.NativeElement, etm.TechnologyName);
        // Both casts throw InvalidCastException if the factory returns another control class.
        var cellPlay = (WinGridEXCell)UITestControlFactory.FromNativeElement(cell.NativeElement, gtm.TechnologyName);
        comboPlay.Value = "Fruit";
        cellPlay.Value = "Mango";
        // Pumps messages so the combo and grid show the values set through the playback classes.
        Application.DoEvents();
        Say("6", "WinJanusComboBox.Value = Fruit: combo shows " + combo.Text + ", reads back " + comboPlay.Value);
        Say("6", "WinGridEXCell.Value = Mango: grid shows " + grid.Rows[3].Cells[1].FormattedValue + ", data " + data.Rows[2]["Name"] + ", reads back " + cellPlay.Value);

        // An optional first argument gives seconds, for example "5" becomes 5000 ms; int.Parse
        // throws on non-numeric input, and Application.Run blocks until the timer closes the form.
        if (args.Length > 0)
        {
            var timer = new Timer { Interval = int.Parse(args[0]) * 1000 };
            timer.Tick += (s, e) => form.Close();
            timer.Start();
            Application.Run(form);
        }
        // Runs whether or not the form was kept open, but only if no earlier job threw.
        Playback.Cleanup();
    }
}
