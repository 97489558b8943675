// Stands in for the Coded UI Test framework's playback side (Microsoft.VisualStudio.TestTools.UITesting
// and its WinControls/HtmlControls namespaces); it is not it. Playback loads extension packages,
// chooses technology managers and property providers by support level, and reads and writes
// control properties through them.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting.Msaa;

namespace Microsoft.VisualStudio.TestTools.UITesting
{
    public static class Playback
    {
        static readonly MsaaTechnologyManager msaa = new MsaaTechnologyManager();
        static readonly MsaaPropertyProvider msaaProvider = new MsaaPropertyProvider();
        static readonly List<UITestExtensionPackage> packages = new List<UITestExtensionPackage>();

        public static bool IsInitialized { get; set; }

        /// <summary>
        /// Only sets the flag in this stub, whereas the Coded UI Playback.Initialize also starts
        /// the playback engine and loads its extension packages.
        /// </summary>
        public static void Initialize() { IsInitialized = true; }

        public static void Cleanup()
        {
            foreach (var p in packages) p.Dispose();
            packages.Clear();
            IsInitialized = false;
        }

        // Loads every extension package class an assembly declares, as the host does for its extension folder.
        public static IList<UITestExtensionPackage> LoadExtensions(Assembly assembly)
        {
            var loaded = assembly.GetTypes().Where(t => typeof(UITestExtensionPackage).IsAssignableFrom(t) && !t.IsAbstract)
                .Select(t => (UITestExtensionPackage)Activator.CreateInstance(t, true)).ToList();
            packages.AddRange(loaded);
            return loaded;
        }

        static IEnumerable<T> Services<T>() where T : class
        {
            return packages.SelectMany(p => (p.GetService(typeof(T)) as T[]) ?? new T[0]);
        }

        public static IEnumerable<UITestActionFilter> ActionFilters { get { return Services<UITestActionFilter>(); } }

        public static UITechnologyManager GetCoreTechnologyManager(string technologyName)
        {
            return string.Equals(technologyName, msaa.TechnologyName, StringComparison.OrdinalIgnoreCase) ? msaa : null;
        }

        public static UITechnologyManager GetTechnologyManager(string technologyName)
        {
            return Services<UITechnologyManager>().FirstOrDefault(m => string.Equals(m.TechnologyName, technologyName, StringComparison.OrdinalIgnoreCase))
                ?? GetCoreTechnologyManager(technologyName);
        }

        // The service that rates highest; the core one when no extension beats it.
        static T Best<T>(T core, Func<T, int> level) where T : class
        {
            T best = core;
            int top = level(core);
            foreach (var s in Services<T>())
            {
                int l = level(s);
                if (l > top) { best = s; top = l; }
            }
            return best;
        }

        public static UITechnologyManager GetTechnologyManager(IntPtr windowHandle) { return Best<UITechnologyManager>(msaa, m => m.GetControlSupportLevel(windowHandle)); }

        public static UITestPropertyProvider GetCorePropertyProvider(UITestControl uiControl) { return msaaProvider; }

        public static UITestPropertyProvider GetPropertyProvider(UITestControl uiControl) { return Best<UITestPropertyProvider>(msaaProvider, p => p.GetControlSupportLevel(uiControl)); }

        // Runs a query (such as Name='Row3' && ControlType='Row') through the parent's technology manager.
        public static UITechnologyElement Search(UITechnologyElement parent, IQueryCondition condition)
        {
            object cookie;
            var manager = parent.TechnologyManager;
            manager.ParseQueryId(condition + "", out cookie);
            var found = manager.Search(cookie, parent, 1);
            return found == null ? null : found.OfType<UITechnologyElement>().FirstOrDefault();
        }

        public static void Wait(int thinkTimeMilliseconds)
        {
            Application.DoEvents();
            Thread.Sleep(thinkTimeMilliseconds);
            Application.DoEvents();
        }
    }

    public static class UITestControlFactory
    {
        public static UITestControl FromWindowHandle(IntPtr windowHandle)
        {
            var manager = Playback.GetTechnologyManager(windowHandle);
            return FromElement(Own(manager, manager.GetElementFromWindowHandle(windowHandle)));
        }

        public static UITestControl FromNativeElement(object nativeElement, string technologyName)
        {
            var manager = Playback.GetTechnologyManager(technologyName);
            return manager == null ? null : FromElement(Own(manager, manager.GetElementFromNativeElement(nativeElement)));
        }

        // An element a manager hands back in another technology is converted into the manager's own.
        static IUITechnologyElement Own(UITechnologyManager manager, IUITechnologyElement element)
        {
            int level;
            if (element == null || element.TechnologyName == manager.TechnologyName) return element;
            return manager.ConvertToThisTechnology(element, out level) ?? element;
        }

        // Binds the element to the specialized control class its property provider names.
        public static UITestControl FromElement(IUITechnologyElement element)
        {
            var element2 = element as UITechnologyElement;
            if (element2 == null) return null;
            var probe = new UITestControl { Element = element2 };
            Type type = null;
            try { type = Playback.GetPropertyProvider(probe).GetSpecializedClass(probe); } catch (NotSupportedException) { }
            if (type == null) return probe;
            var control = (UITestControl)Activator.CreateInstance(type, new object[] { null });
            control.Element = element2;
            return control;
        }
    }

    public class UITestControl
    {
        string technologyName;

        public UITestControl() : this(null) { }
        /// <summary>
        /// The container is ignored in this stub, unlike the Coded UI UITestControl, which keeps it
        /// as the control's Container.
        /// </summary>
        public UITestControl(UITestControl container) { }

        internal UITechnologyElement Element { get; set; }

        public string TechnologyName
        {
            get { return technologyName ?? (Element == null ? null : Element.TechnologyName); }
            set { technologyName = value; }
        }
        public ControlType ControlType { get { return ControlType.GetControlType(Element == null ? null : Element.ControlTypeName); } }
        public IntPtr WindowHandle { get { return Element == null ? IntPtr.Zero : Element.WindowHandle; } }
        public object NativeElement { get { return Element == null ? null : Element.NativeElement; } }
        public virtual string FriendlyName { get { return Element == null ? null : Element.FriendlyName; } }

        public void CopyFrom(UITestControl control) { Element = control.Element; technologyName = control.technologyName; }

        public object GetProperty(string propertyName)
        {
            try { return Playback.GetPropertyProvider(this).GetPropertyValue(this, propertyName); }
            catch (NotSupportedException) { return GetOwnProperty(propertyName); }
        }

        public void SetProperty(string propertyName, object value)
        {
            Playback.GetPropertyProvider(this).SetPropertyValue(this, propertyName, value);
        }

        // The properties every control answers itself when its provider hands them back.
        object GetOwnProperty(string name)
        {
            var n = StringComparer.OrdinalIgnoreCase;
            if (n.Equals(name, PropertyNames.Name)) return Element.Name;
            if (n.Equals(name, PropertyNames.ControlType)) return ControlType;
            if (n.Equals(name, PropertyNames.ClassName)) return Element.ClassName;
            if (n.Equals(name, PropertyNames.TechnologyName)) return TechnologyName;
            if (n.Equals(name, PropertyNames.FriendlyName)) return FriendlyName;
            if (n.Equals(name, PropertyNames.WindowHandle)) return WindowHandle;
            if (n.Equals(name, PropertyNames.NativeElement)) return NativeElement;
            if (n.Equals(name, PropertyNames.UITechnologyElement)) return Element;
            if (n.Equals(name, PropertyNames.Exists)) return Element != null;
            throw new NotSupportedException(name);
        }

        public abstract class PropertyNames
        {
            protected PropertyNames() { }
            public static readonly string BoundingRectangle = "BoundingRectangle";
            public static readonly string ClassName = "ClassName";
            public static readonly string ControlType = "ControlType";
            public static readonly string Enabled = "Enabled";
            public static readonly string Exists = "Exists";
            public static readonly string FriendlyName = "FriendlyName";
            public static readonly string HasFocus = "HasFocus";
            public static readonly string Instance = "Instance";
            public static readonly string IsTopParent = "IsTopParent";
            public static readonly string MaxDepth = "MaxDepth";
            public static readonly string Name = "Name";
            public static readonly string NativeElement = "NativeElement";
            public static readonly string QueryId = "QueryId";
            public static readonly string TechnologyName = "TechnologyName";
            public static readonly string TopParent = "TopParent";
            public static readonly string UITechnologyElement = "UITechnologyElement";
            public static readonly string WindowHandle = "WindowHandle";
        }
    }

    // One instance per name, so controls compare their types by reference.
    public class ControlType
    {
        static readonly Dictionary<string, ControlType> all = new Dictionary<string, ControlType>(StringComparer.OrdinalIgnoreCase);
        ControlType(string name) { Name = name; }
        public string Name { get; private set; }
        public override string ToString() { return Name; }

        public static ControlType GetControlType(string name)
        {
            lock (all)
            {
                ControlType t;
                if (!all.TryGetValue(name ?? "", out t)) all[name ?? ""] = t = new ControlType(name ?? "");
                return t;
            }
        }

        public static readonly ControlType Window = GetControlType("Window");
        public static readonly ControlType Client = GetControlType("Client");
        public static readonly ControlType Table = GetControlType("Table");
        public static readonly ControlType Row = GetControlType("Row");
        public static readonly ControlType Cell = GetControlType("Cell");
        public static readonly ControlType ColumnHeader = GetControlType("ColumnHeader");
        public static readonly ControlType Button = GetControlType("Button");
        public static readonly ControlType Edit = GetControlType("Edit");
        public static readonly ControlType ComboBox = GetControlType("ComboBox");
    }

    public abstract class UITestPropertyProvider
    {
        public abstract int GetControlSupportLevel(UITestControl uiTestControl);
        public abstract ICollection<string> GetPropertyNames(UITestControl uiTestControl);
        public abstract UITestPropertyDescriptor GetPropertyDescriptor(UITestControl uiTestControl, string propertyName);
        public abstract object GetPropertyValue(UITestControl uiTestControl, string propertyName);
        public abstract void SetPropertyValue(UITestControl uiTestControl, string propertyName, object propertyValue);
        public virtual string[] GetPredefinedSearchProperties(Type specializedClassType) { return null; }
        public virtual string GetPropertyForAction(UITestControl uiTestControl, UITestAction action) { return null; }
        public virtual string[] GetPropertyForControlState(UITestControl uiTestControl, ControlStates uiState, out bool[] stateValues) { stateValues = null; return null; }
        public virtual Type GetSpecializedClass(UITestControl uiTestControl) { return null; }
        public virtual Type GetPropertyNamesClassType(UITestControl uiTestControl) { return null; }
    }

    public class UITestPropertyDescriptor
    {
        public UITestPropertyDescriptor(Type dataType, UITestPropertyAttributes attributes) { DataType = dataType; Attributes = attributes; }
        public Type DataType { get; private set; }
        public UITestPropertyAttributes Attributes { get; private set; }
    }

    [Flags] public enum UITestPropertyAttributes { None = 0, Readable = 1, Writable = 2 }

    /// <summary>
    /// Keyboard has no members in this stub, unlike the Coded UI Keyboard class, which sends
    /// keystrokes during playback.
    /// </summary>
    public static class Keyboard { }
    /// <summary>
    /// Mouse has no members in this stub, unlike the Coded UI Mouse class, which performs clicks,
    /// moves and drags.
    /// </summary>
    public static class Mouse { }
}

namespace Microsoft.VisualStudio.TestTools.UITesting.WinControls
{
    public class WinControl : UITestControl
    {
        public WinControl(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : UITestControl.PropertyNames { protected PropertyNames() { } }
    }

    public class WinWindow : WinControl
    {
        public WinWindow(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : WinControl.PropertyNames { protected PropertyNames() { } }
    }

    public class WinCell : WinControl
    {
        public WinCell(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : WinControl.PropertyNames
        {
            protected PropertyNames() { }
            public static readonly string Value = "Value";
        }

        public virtual string Value
        {
            get { return GetProperty(PropertyNames.Value) + ""; }
            set { SetProperty(PropertyNames.Value, value); }
        }
    }

    public class WinColumnHeader : WinControl
    {
        public WinColumnHeader(UITestControl container) : base(container) { }
    }

    public class WinRow : WinControl
    {
        public WinRow(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : WinControl.PropertyNames { protected PropertyNames() { } }
    }

    public class WinTable : WinControl
    {
        public WinTable(UITestControl container) : base(container) { }
        public virtual UITestControl VerticalScrollBar { get { return null; } }
        public new abstract class PropertyNames : WinControl.PropertyNames { protected PropertyNames() { } }
    }

    public class WinEdit : WinControl
    {
        public WinEdit(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : WinControl.PropertyNames
        {
            protected PropertyNames() { }
            public static readonly string Text = "Text";
        }
    }

    public class WinButton : WinControl
    {
        public WinButton(UITestControl container) : base(container) { }
        public new abstract class PropertyNames : WinControl.PropertyNames { protected PropertyNames() { } }
    }
}

namespace Microsoft.VisualStudio.TestTools.UITesting.HtmlControls
{
    // Only so the namespace the extension imports exists.
    public class HtmlControl : UITestControl { }
}
