// Stands in for the Coded UI Test framework's extension API (Microsoft.VisualStudio.TestTools.UITest.Extension);
// it is not it. Only the members the GridEX extension calls or overrides, doing plain work.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Microsoft.VisualStudio.TestTools.UITest.Extension
{
    public interface IUITechnologyElement
    {
        IntPtr WindowHandle { get; }
        string ControlTypeName { get; }
        string Name { get; }
        object NativeElement { get; }
        string TechnologyName { get; }
        void WaitForReady();
        bool Equals(IUITechnologyElement element);
    }

    /// <summary>
    /// In this stub, every member past the abstract ones has a plain default: 0, null or false, a
    /// no-op, options kept in a dictionary, and a clickable point at half the width and height. In
    /// the framework many of these members are abstract, and each technology supplies its own.
    /// </summary>
    public abstract class UITechnologyElement : IUITechnologyElement
    {
        readonly Dictionary<UITechnologyElementOption, object> options = new Dictionary<UITechnologyElementOption, object>();
        readonly List<string> windowTitles = new List<string>();

        public abstract string TechnologyName { get; }
        public abstract UITechnologyManager TechnologyManager { get; }
        public abstract string ControlTypeName { get; }
        public abstract string Name { get; }
        public abstract object NativeElement { get; }
        public abstract IntPtr WindowHandle { get; }
        public abstract string Value { get; set; }
        public abstract bool Equals(IUITechnologyElement element);
        public abstract void GetBoundingRectangle(out int left, out int top, out int width, out int height);

        public virtual int ChildIndex { get { return 0; } }
        public virtual string ClassName { get { return null; } }
        public virtual string FriendlyName { get { return Name; } }
        public virtual bool IsLeafNode { get { return false; } }
        public virtual bool IsPassword { get { return false; } }
        public virtual bool IsTreeSwitchingRequired { get { return false; } }
        public virtual IQueryElement QueryId { get { return null; } }
        public virtual IUITechnologyElement SwitchingElement { get; set; }
        public virtual UITechnologyElement TopLevelElement { get; set; }
        public virtual IList<string> WindowTitles { get { return windowTitles; } }

        public virtual void CacheProperties() { }
        public virtual void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY) { outpointX = pointX; outpointY = pointY; }
        public virtual void GetClickablePoint(out int pointX, out int pointY)
        {
            int l, t, w, h;
            GetBoundingRectangle(out l, out t, out w, out h);
            pointX = w / 2; pointY = h / 2;
        }
        public virtual object GetNativeControlType(NativeControlTypeKind nativeControlTypeKind) { return null; }
        public virtual object GetOption(UITechnologyElementOption technologyElementOption)
        {
            object v;
            return options.TryGetValue(technologyElementOption, out v) ? v : null;
        }
        public virtual void SetOption(UITechnologyElementOption technologyElementOption, object optionValue) { options[technologyElementOption] = optionValue; }
        public virtual object GetPropertyValue(string propertyName) { return null; }
        public virtual string GetQueryIdForRelatedElement(UITestElementKind relatedElement, object additionalInfo, out int maxDepth) { maxDepth = -1; return null; }
        public virtual AccessibleStates GetRequestedState(AccessibleStates requestedState) { return AccessibleStates.None; }
        public virtual bool GetRightToLeftProperty(RightToLeftKind rightToLeftKind) { return false; }
        public virtual int GetScrolledPercentage(ScrollDirection scrollDirection, IUITechnologyElement scrollElement) { return -1; }
        public virtual bool InitializeProgrammaticScroll() { return false; }
        public virtual void InvokeProgrammaticAction(ProgrammaticActionOption programmaticActionOption) { }
        public virtual void ScrollProgrammatically(ScrollDirection scrollDirection, ScrollAmount scrollAmount) { }
        public virtual void SetFocus() { }
        public virtual void WaitForReady() { }
    }

    /// <summary>
    /// This stub gives these members fixed defaults: null, zero or false, an empty child list, and
    /// the query string handed back unchanged as its own cookie. The framework declares most of a
    /// technology manager's members abstract, so here a manager that skips one still compiles and
    /// gets the default.
    /// </summary>
    public abstract class UITechnologyManager
    {
        public abstract string TechnologyName { get; }
        public virtual void SetTechnologyManagerProperty(UITechnologyManagerProperty propertyName, object propertyValue) { }

        public virtual int GetControlSupportLevel(IntPtr windowHandle) { return 0; }
        public virtual IUITechnologyElement GetElementFromNativeElement(object nativeElement) { return null; }
        public virtual IUITechnologyElement GetElementFromPoint(int pointX, int pointY) { return null; }
        public virtual IUITechnologyElement GetElementFromWindowHandle(IntPtr handle) { return null; }
        public virtual IUITechnologyElement GetFocusedElement(IntPtr handle) { return null; }
        public virtual ILastInvocationInfo GetLastInvocationInfo() { return null; }
        public virtual IUITechnologyElement GetNextSibling(IUITechnologyElement element) { return null; }
        public virtual IUITechnologyElement GetPreviousSibling(IUITechnologyElement element) { return null; }
        public virtual IUITechnologyElement GetParent(IUITechnologyElement element) { return null; }
        public virtual System.Collections.IEnumerator GetChildren(IUITechnologyElement element, object parsedQueryIdCookie) { return new object[0].GetEnumerator(); }
        public virtual IUISynchronizationWaiter GetSynchronizationWaiter(IUITechnologyElement element, UITestEventType eventType) { return null; }
        public virtual string ParseQueryId(string queryElement, out object parsedQueryIdCookie) { parsedQueryIdCookie = queryElement; return queryElement; }
        public virtual object[] Search(object parsedQueryIdCookie, IUITechnologyElement parentElement, int maxDepth) { return null; }
        public virtual bool MatchElement(IUITechnologyElement element, object parsedQueryIdCookie, out bool useEngine) { useEngine = true; return false; }
        public virtual IUITechnologyElement ConvertToThisTechnology(IUITechnologyElement elementToConvert, out int supportLevel) { supportLevel = 0; return null; }
        public virtual void ProcessMouseEnter(IntPtr handle) { }
        public virtual void CancelStep() { }
        public virtual void StartSession(bool recordingSession) { }
        public virtual void StopSession() { }
        public virtual bool AddEventHandler(IUITechnologyElement element, UITestEventType eventType, IUITestEventNotify eventSink) { return false; }
        public virtual bool RemoveEventHandler(IUITechnologyElement element, UITestEventType eventType, IUITestEventNotify eventSink) { return false; }
        public virtual bool AddGlobalEventHandler(UITestEventType eventType, IUITestEventNotify eventSink) { return false; }
        public virtual bool RemoveGlobalEventHandler(UITestEventType eventType, IUITestEventNotify eventSink) { return false; }
    }

    public abstract class UITestExtensionPackage : IServiceProvider, IDisposable
    {
        public abstract string PackageDescription { get; }
        public abstract string PackageName { get; }
        public abstract string PackageVendor { get; }
        public abstract Version PackageVersion { get; }
        public abstract Version VSVersion { get; }
        public abstract object GetService(Type serviceType);
        public abstract void Dispose();
    }

    public interface IQueryElement
    {
        string[] SearchConfigurations { get; set; }
        IUITechnologyElement Ancestor { get; set; }
        IQueryCondition Condition { get; set; }
    }

    public class QueryElement : IQueryElement
    {
        public string[] SearchConfigurations { get; set; }
        public IUITechnologyElement Ancestor { get; set; }
        public IQueryCondition Condition { get; set; }
    }

    public interface IQueryCondition { }

    public abstract class QueryCondition : IQueryCondition { }

    // Written as Name='value'; the form the host hands to a technology manager's ParseQueryId.
    public class PropertyCondition : QueryCondition
    {
        public PropertyCondition(string propertyName, object value) { PropertyName = propertyName; Value = value; }
        public string PropertyName { get; private set; }
        public object Value { get; private set; }
        public override string ToString() { return PropertyName + "='" + Value + "'"; }
    }

    public class AndCondition : QueryCondition
    {
        readonly IQueryCondition[] conditions;
        public AndCondition(params IQueryCondition[] conditions) { this.conditions = conditions; }
        public override string ToString() { return string.Join(" && ", Array.ConvertAll(conditions, c => c + "")); }
    }

    public static class SearchConfiguration
    {
        public static readonly string AlwaysSearch = "AlwaysSearch";
        public static readonly string VisibleOnly = "VisibleOnly";
    }

    public enum UITechnologyElementOption { None, ScrollOptions, AutoEnsureVisible, ResizeOnClick, ForceRealClick, MoveOnClick, SynchronizationOptions }
    public enum ScrollOptions { None }
    public enum UISynchronizationOptions { None }
    public enum UITechnologyManagerProperty { SupportSynchronizationEvents, SupportDragAndDrop, UseCustomSearch, EnableCaching }
    [Flags] public enum ControlStates : long { None = 0, Checked = 0x10, Indeterminate = 0x20 }
    public enum NativeControlTypeKind { }
    public enum UITestElementKind { }
    public enum RightToLeftKind { }
    public enum ScrollDirection { }
    public enum ScrollAmount { }
    public enum ProgrammaticActionOption { }
    public enum UITestEventType { }
    public interface IUITestEventNotify { }
    public interface IUISynchronizationWaiter { }
    public interface ILastInvocationInfo { }
}
