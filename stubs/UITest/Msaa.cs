// Stands in for the Coded UI Test framework's core MSAA technology (manager, elements, property
// provider) over the WinForms windows of this process; it is not it. Mono's AccessibleObject throws
// from its IAccessible members, so AccessibleAdapter gives an IAccessible over the managed members.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Accessibility;
using Microsoft.VisualStudio.TestTools.UITest.Extension;

namespace Microsoft.VisualStudio.TestTools.UITesting.Msaa
{
    public class AccessibleAdapter : IAccessible
    {
        static readonly ConditionalWeakTable<AccessibleObject, AccessibleAdapter> cache = new ConditionalWeakTable<AccessibleObject, AccessibleAdapter>();

        AccessibleAdapter(AccessibleObject accessible) { Accessible = accessible; }

        public AccessibleObject Accessible { get; private set; }

        public static AccessibleAdapter For(AccessibleObject accessible)
        {
            return accessible == null ? null : cache.GetValue(accessible, a => new AccessibleAdapter(a));
        }

        // The control whose window shows this object: the nearest owner up the parent chain.
        public Control Owner
        {
            get
            {
                for (var a = Accessible; a != null; a = a.Parent)
                {
                    var c = a as Control.ControlAccessibleObject;
                    if (c != null) return c.Owner;
                }
                return null;
            }
        }

        // Mono's own control objects report Default and keep no value: role and value come from the control.
        bool Plain { get { return Accessible.GetType() == typeof(Control.ControlAccessibleObject); } }

        public AccessibleRole Role
        {
            get
            {
                var r = Accessible.Role;
                if (r != AccessibleRole.Default || !Plain) return r;
                var o = Owner;
                if (o is TextBoxBase) return AccessibleRole.Text;
                if (o is ComboBox) return AccessibleRole.ComboBox;
                if (o is ButtonBase) return AccessibleRole.PushButton;
                if (o is ListBox) return AccessibleRole.List;
                return AccessibleRole.Window;
            }
        }

        public string Value
        {
            get { return Plain && (Owner is TextBoxBase || Owner is ComboBox) ? Owner.Text : Accessible.Value; }
            set { if (Plain) Owner.Text = value; else Accessible.Value = value; }
        }

        AccessibleAdapter Target(object childID)
        {
            return childID is int && (int)childID > 0 ? (AccessibleAdapter)get_accChild(childID) : this;
        }

        public override bool Equals(object obj)
        {
            var o = obj as AccessibleAdapter;
            return o != null && Accessible.Equals(o.Accessible);
        }
        public override int GetHashCode() { return Accessible.GetHashCode(); }

        public object accParent { get { return For(Parent); } }

        // As .NET 4.7.2 and later do (Mono does not), a grid's editing control reports the grid's
        // current cell, its focused child, as its parent.
        public AccessibleObject Parent
        {
            get
            {
                var e = Plain ? Owner as IDataGridViewEditingControl : null;
                var grid = e == null ? null : e.EditingControlDataGridView;
                return (grid == null ? null : grid.AccessibilityObject.GetFocused()) ?? Accessible.Parent;
            }
        }
        public int accChildCount { get { return Math.Max(0, Accessible.GetChildCount()); } }
        public object accFocus { get { return For(Accessible.GetFocused()); } }
        public object accSelection { get { return For(Accessible.GetSelected()); } }
        public object get_accChild(object childID) { return For(Accessible.GetChild((int)childID - 1)); }
        public string get_accName(object childID) { return Target(childID).Accessible.Name; }
        public void set_accName(object childID, string newName) { Target(childID).Accessible.Name = newName; }
        public string get_accValue(object childID) { return Target(childID).Value; }
        public void set_accValue(object childID, string newValue) { Target(childID).Value = newValue; }
        public string get_accDescription(object childID) { return Target(childID).Accessible.Description; }
        public object get_accRole(object childID) { return (int)Target(childID).Role; }
        public object get_accState(object childID) { return (int)Target(childID).Accessible.State; }
        public string get_accHelp(object childID) { return Target(childID).Accessible.Help; }
        public int get_accHelpTopic(out string pszHelpFile, object childID) { return Target(childID).Accessible.GetHelpTopic(out pszHelpFile); }
        public string get_accKeyboardShortcut(object childID) { return Target(childID).Accessible.KeyboardShortcut; }
        public string get_accDefaultAction(object childID) { return Target(childID).Accessible.DefaultAction; }
        public void accSelect(int flagsSelect, object childID) { Target(childID).Accessible.Select((AccessibleSelection)flagsSelect); }
        public void accDoDefaultAction(object childID) { Target(childID).Accessible.DoDefaultAction(); }
        public object accHitTest(int xLeft, int yTop) { return For(Accessible.HitTest(xLeft, yTop)); }
        public object accNavigate(int navDir, object childID) { return For(Target(childID).Accessible.Navigate((AccessibleNavigation)navDir)); }

        public void accLocation(out int pxLeft, out int pyTop, out int pcxWidth, out int pcyHeight, object childID)
        {
            var t = Target(childID);
            var o = t.Owner;
            // Mono reports a control's bounds relative to its parent; MSAA gives screen coordinates.
            var r = t.Plain && o != null ? o.RectangleToScreen(o.ClientRectangle) : t.Accessible.Bounds;
            pxLeft = r.Left; pyTop = r.Top; pcxWidth = r.Width; pcyHeight = r.Height;
        }
    }

    public class MsaaElement : UITechnologyElement
    {
        readonly MsaaTechnologyManager manager;

        public MsaaElement(MsaaTechnologyManager manager, AccessibleAdapter accessible) { this.manager = manager; Accessible = accessible; }

        public AccessibleAdapter Accessible { get; private set; }

        public override string TechnologyName { get { return manager.TechnologyName; } }
        public override UITechnologyManager TechnologyManager { get { return manager; } }
        public override string Name { get { return Accessible.get_accName(0); } }
        public override string ClassName { get { var o = Accessible.Owner; return o == null ? null : o.GetType().FullName; } }
        public override object NativeElement { get { return new object[] { Accessible, 0 }; } }
        public override IntPtr WindowHandle { get { var o = Accessible.Owner; return o == null ? IntPtr.Zero : o.Handle; } }
        public override string Value { get { return Accessible.Value; } set { Accessible.Value = value; } }

        public override string ControlTypeName
        {
            get
            {
                switch (Accessible.Role)
                {
                    case AccessibleRole.Text: return "Edit";
                    case AccessibleRole.PushButton: return "Button";
                    case AccessibleRole.ButtonDropDown: return "DropDownButton";
                    default: return Accessible.Role.ToString();
                }
            }
        }

        public override void GetBoundingRectangle(out int left, out int top, out int width, out int height)
        {
            Accessible.accLocation(out left, out top, out width, out height, 0);
        }

        public override void SetFocus() { var o = Accessible.Owner; if (o != null) o.Focus(); }
        /// <summary>
        /// This stub pumps this process's message queue once with Application.DoEvents and returns.
        /// The framework's MSAA element instead waits for the target to become ready.
        /// </summary>
        public override void WaitForReady() { Application.DoEvents(); }

        public override bool Equals(IUITechnologyElement element)
        {
            var e = element as MsaaElement;
            return e != null && Accessible.Equals(e.Accessible);
        }
        public override bool Equals(object obj) { return Equals(obj as IUITechnologyElement); }
        public override int GetHashCode() { return Accessible.GetHashCode(); }
        public override string ToString() { return ControlTypeName + " '" + Name + "'"; }
    }

    public class MsaaTechnologyManager : UITechnologyManager
    {
        public override string TechnologyName { get { return "MSAA"; } }

        MsaaElement Element(AccessibleObject accessible)
        {
            return accessible == null ? null : new MsaaElement(this, AccessibleAdapter.For(accessible));
        }

        static AccessibleObject Unwrap(IUITechnologyElement element)
        {
            var e = element as MsaaElement;
            return e == null ? null : e.Accessible.Accessible;
        }

        // Native support for every live window of this process.
        public override int GetControlSupportLevel(IntPtr windowHandle)
        {
            return Control.FromHandle(windowHandle) != null ? 100 : 0;
        }

        public override IUITechnologyElement GetElementFromNativeElement(object nativeElement)
        {
            var pair = nativeElement as object[];
            var a = (pair != null && pair.Length > 0 ? pair[0] : nativeElement) as AccessibleAdapter;
            if (a != null && pair != null && pair.Length > 1 && pair[1] is int && (int)pair[1] > 0)
                a = (AccessibleAdapter)a.get_accChild(pair[1]);
            return a == null ? Element(nativeElement as AccessibleObject) : new MsaaElement(this, a);
        }

        public override IUITechnologyElement GetElementFromWindowHandle(IntPtr handle)
        {
            var c = Control.FromHandle(handle);
            return c == null ? null : Element(c.AccessibilityObject);
        }

        /// <summary>
        /// This stub looks only at the visible forms of this process listed in
        /// Application.OpenForms. It takes the last listed form whose bounds hold the point,
        /// whatever the z-order, then walks down through visible children. The framework hit-tests
        /// the screen through MSAA and can return windows of any process.
        /// </summary>
        public override IUITechnologyElement GetElementFromPoint(int pointX, int pointY)
        {
            var p = new Point(pointX, pointY);
            Control hit = null;
            foreach (Form f in Application.OpenForms)
                if (f.Visible && f.Bounds.Contains(p)) hit = f;
            for (var c = hit; c != null; c = c.GetChildAtPoint(c.PointToClient(p), GetChildAtPointSkip.Invisible)) hit = c;
            if (hit == null) return null;
            return Element(hit.AccessibilityObject.HitTest(pointX, pointY) ?? hit.AccessibilityObject);
        }

        public override IUITechnologyElement GetFocusedElement(IntPtr handle)
        {
            var c = Control.FromHandle(handle);
            if (c == null) return null;
            while (c.Controls.Cast<Control>().Any(x => x.ContainsFocus)) c = c.Controls.Cast<Control>().First(x => x.ContainsFocus);
            return Element(c.AccessibilityObject.GetFocused() ?? c.AccessibilityObject);
        }

        public override IUITechnologyElement GetParent(IUITechnologyElement element)
        {
            var e = element as MsaaElement;
            return e == null ? null : Element(e.Accessible.Parent);
        }

        public override IUITechnologyElement GetNextSibling(IUITechnologyElement element) { return Sibling(element, 1); }
        public override IUITechnologyElement GetPreviousSibling(IUITechnologyElement element) { return Sibling(element, -1); }

        IUITechnologyElement Sibling(IUITechnologyElement element, int step)
        {
            var a = Unwrap(element);
            var p = a == null ? null : a.Parent;
            if (p == null) return null;
            for (int i = 0, n = p.GetChildCount(); i < n; i++)
                if (a.Equals(p.GetChild(i)))
                    return i + step >= 0 && i + step < n ? Element(p.GetChild(i + step)) : null;
            return null;
        }

        public override IEnumerator GetChildren(IUITechnologyElement element, object parsedQueryIdCookie)
        {
            var a = Unwrap(element);
            var list = new ArrayList();
            for (int i = 0, n = a == null ? 0 : a.GetChildCount(); i < n; i++) list.Add(Element(a.GetChild(i)));
            return list.GetEnumerator();
        }

        public override IUITechnologyElement ConvertToThisTechnology(IUITechnologyElement elementToConvert, out int supportLevel)
        {
            var e = GetElementFromNativeElement(elementToConvert.NativeElement);
            supportLevel = e == null ? 0 : 100;
            return e;
        }
    }

    // Names, descriptors and values of MSAA controls: Name, ControlType, ClassName and the
    // accessible value, which edits and combo boxes show as Text and other controls as Value.
    public class MsaaPropertyProvider : UITestPropertyProvider
    {
        static bool HasText(UITestControl c) { return c.ControlType == ControlType.Edit || c.ControlType == ControlType.ComboBox; }

        static bool IsValue(UITestControl c, string name)
        {
            return string.Equals(name, HasText(c) ? "Text" : "Value", StringComparison.OrdinalIgnoreCase);
        }

        static UITechnologyElement Element(UITestControl c)
        {
            return (UITechnologyElement)c.GetProperty(UITestControl.PropertyNames.UITechnologyElement);
        }

        public override int GetControlSupportLevel(UITestControl uiTestControl) { return 1; }

        public override ICollection<string> GetPropertyNames(UITestControl uiTestControl)
        {
            return new List<string> { "Name", "ControlType", "ClassName", HasText(uiTestControl) ? "Text" : "Value" };
        }

        public override UITestPropertyDescriptor GetPropertyDescriptor(UITestControl uiTestControl, string propertyName)
        {
            if (!GetPropertyNames(uiTestControl).Contains(propertyName, StringComparer.OrdinalIgnoreCase)) return null;
            return new UITestPropertyDescriptor(typeof(string), IsValue(uiTestControl, propertyName)
                ? UITestPropertyAttributes.Readable | UITestPropertyAttributes.Writable : UITestPropertyAttributes.Readable);
        }

        /// <summary>
        /// This stub reads only the value property, which is Text or Value depending on the control
        /// type. Name, ControlType and ClassName appear in GetPropertyNames but throw
        /// NotSupportedException here, unlike the framework's provider, which returns them.
        /// </summary>
        public override object GetPropertyValue(UITestControl uiTestControl, string propertyName)
        {
            if (IsValue(uiTestControl, propertyName)) return Element(uiTestControl).Value;
            throw new NotSupportedException(propertyName);
        }

        public override void SetPropertyValue(UITestControl uiTestControl, string propertyName, object propertyValue)
        {
            if (!IsValue(uiTestControl, propertyName)) throw new NotSupportedException(propertyName);
            Element(uiTestControl).Value = propertyValue + "";
        }
    }
}
