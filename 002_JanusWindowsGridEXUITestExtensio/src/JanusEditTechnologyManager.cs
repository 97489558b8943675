namespace Janus.Windows.GridEX.UITestExtension
{
    #region Using Directives

    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Runtime.InteropServices;
    using Accessibility;
    using Microsoft.CSharp.RuntimeBinder;
    using Microsoft.VisualStudio.TestTools.UITest.Extension;
    using Microsoft.VisualStudio.TestTools.UITesting;

    #endregion

    [ComVisible(true)]
    public sealed class JanusEditTechnologyManager :
        UITechnologyManager, IJanusTechnologyManager
    {
        #region Fields (1)

        /// <summary>
        /// This is the core MSAA manager that every call here delegates to. It is fetched on first
        /// use and then kept.
        /// </summary>
        private UITechnologyManager innerManager;
        /// <summary>
        /// Wrappers are cached per inner MSAA element, so repeated lookups return the same wrapper
        /// instance. Only Edit, ComboBox and Button elements inside an edit-base window are stored
        /// here. Inner text box and drop-down wrappers are created fresh on each call.
        /// </summary>
        private Dictionary<IUITechnologyElement, JanusTechnologyElementBase> _createdElements;

        #endregion Fields

        #region Constructors (1)

        /// <summary>
        /// Initializes a new instance of the JanusEditTechnologyManager class.
        /// </summary>
        public JanusEditTechnologyManager()
            : base()
        {

            // Custom search makes the framework call Search below, which resolves the inner text
            // box, combo or edit button itself. Caching lets it reuse elements it has already
            // found.
            this.SetTechnologyManagerProperty(UITechnologyManagerProperty.UseCustomSearch, true);
            this.SetTechnologyManagerProperty(UITechnologyManagerProperty.EnableCaching, true);

        }

        #endregion Constructors

        #region Properties (2)

        /// <summary>
        /// Gets the name of this technology manager.
        /// </summary>
        public override string TechnologyName
        {
            get
            {
                return Utilities.EditControlsTechnologyName;
            }
        }

        /// <summary>
        /// Gets the inner manager.
        /// </summary>
        internal UITechnologyManager InnerManager
        {
            get
            {
                if (innerManager == null)
                {
                    // otherwise we need to look it up
                    innerManager = Playback.GetCoreTechnologyManager(Utilities.MSAATechnologyName);
                }
                return innerManager;
            }
        }

        #endregion

        #region Methods (26)

        // Public Methods (22) 

        /// <summary>
        /// Adds new event handler to an element.
        /// </summary>
        /// <param name="element">The element to which we add the event handler.</param>
        /// <param name="eventType">The type of the event.</param>
        /// <param name="eventSink">The event sink that will handle the event.</param>
        /// <returns>True if the handler was successfully added.</returns>
        public override bool AddEventHandler(
            IUITechnologyElement element,
            UITestEventType eventType,
            IUITestEventNotify eventSink)
        {
            return false;
        }

        /// <summary>
        /// Adds new global event handler to an element.
        /// </summary>
        /// <param name="eventType">The type of the event.</param>
        /// <param name="eventSink">The event sink that will handle the event.</param>
        /// <returns>True if the handler was successfully added.</returns>
        public override bool AddGlobalEventHandler(
            UITestEventType eventType,
            IUITestEventNotify eventSink)
        {
            return false;
        }

        /// <summary>
        /// Cancels step if the manager has something to cancel.
        /// </summary>
        public override void CancelStep()
        {
        }

        /// <summary>
        /// Converts a UITechnologyElement to an element from this
        /// technology, if they are compatible.
        /// </summary>
        /// <param name="elementToConvert">The element to convert.</param>
        /// <param name="supportLevel">The return value elements support level.</param>
        /// <returns>The converted element if conversion was successful.</returns>
        public override IUITechnologyElement ConvertToThisTechnology(
            IUITechnologyElement elementToConvert,
            out int supportLevel)
        {
            // The element is re-resolved through MSAA from its native element so that this
            // manager's mapping rules apply to it.
            IUITechnologyElement elementFromNativeElement = this.InnerManager.GetElementFromNativeElement(elementToConvert.NativeElement);

            if (elementFromNativeElement != null)
            {
                // The level is fixed at 200 when MSAA recognises the native element, matching the
                // level GetControlSupportLevel claims.
                supportLevel = 200;

                if (string.Equals(elementFromNativeElement.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Window.Name, StringComparison.OrdinalIgnoreCase))
                {
                    // A window-type element becomes the container that searches for inner edit
                    // parts start from.
                    return new JanusEditContainer(this, elementFromNativeElement);
                }
                else
                {
                    return GetElement(elementFromNativeElement);
                }

            }
            else
            {
                // When MSAA cannot resolve the native element directly, its own conversion decides
                // the support level, and only the result is wrapped.
                IUITechnologyElement innerElement = this.InnerManager.ConvertToThisTechnology(elementToConvert, out supportLevel);
                return GetElement(innerElement);

            }

        }

        /// <summary>
        /// Gets the children of the given element.
        /// </summary>
        /// <param name="element">The element whose children we return.</param>
        /// <param name="parsedQueryIdCookie">The cooked info about the identification properties.</param>
        /// <returns>The children in an enumerartor.</returns>
        [DebuggerStepThrough]
        public override IEnumerator GetChildren(IUITechnologyElement element, object parsedQueryIdCookie)
        {
            // Children are always enumerated on the underlying MSAA element, never on the wrapper.
            IEnumerator en = InnerManager.GetChildren(element.GetMSAAElement(), parsedQueryIdCookie);

            en.Reset();
            while (en.MoveNext())
            {
                IUITechnologyElement item = en.Current as IUITechnologyElement;
                // The first Edit child ends the scan. Only that single wrapped edit is returned,
                // so the caller sees the edit as the only child.
                if (item != null && string.Equals(item.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Edit.Name, StringComparison.OrdinalIgnoreCase))
                    return new List<object>() { GetElement(item) }.GetEnumerator();

            }

            en.Reset();
            return en;
        }

        /// <summary>
        /// Gets a value indicating the support level of the given window.
        /// </summary>
        /// <param name="windowHandle">The handle for the window whose support
        /// level is determined.</param>
        /// <returns>What level of support this manager can have for the
        /// control owning this window handle.</returns>
        public override int GetControlSupportLevel(IntPtr windowHandle)
        {
            // This manager claims a window with level 200 only when the MSAA manager also supports
            // it (level above the default) and the handle is an edit base, its inner control or a combo
            // drop-down. For every other window it returns 0, so other managers handle it.
            int result = InnerManager.GetControlSupportLevel(windowHandle);

            if (result > (int)ControlSupportLevel.DefaultSupport)
            {
                if (windowHandle.IsEditBase() || windowHandle.IsEditBaseInnerControl() || windowHandle.IsDropDownInCombo())
                    return 200;
            }
            return (int)ControlSupportLevel.NoSupport;
        }

        /// <summary>
        /// Gets the element from a native element.
        /// </summary>
        /// <param name="nativeElement">The native element.</param>
        /// <returns>The element corresponding to the native element.</returns>
        public override IUITechnologyElement GetElementFromNativeElement(object nativeElement)
        {
            return GetElement(InnerManager.GetElementFromNativeElement(nativeElement));
        }

        /// <summary>
        /// Gets the element from a specific point.
        /// </summary>
        /// <param name="pointX">The x coordinate.</param>
        /// <param name="pointY">The y coordinate.</param>
        /// <returns>The element found.</returns>
        public override IUITechnologyElement GetElementFromPoint(int pointX, int pointY)
        {
            return GetElement(InnerManager.GetElementFromPoint(pointX, pointY));
        }

        /// <summary>
        /// Gets an element from a window handle.
        /// </summary>
        /// <param name="handle">The handle of interest.</param>
        /// <returns>The root element for this window.</returns>
        public override IUITechnologyElement GetElementFromWindowHandle(IntPtr handle)
        {
            return GetElement(InnerManager.GetElementFromWindowHandle(handle));
        }

        /// <summary>
        /// Gets the focused element of the given window.
        /// </summary>
        /// <param name="handle">The window handle of interest.</param>
        /// <returns>The focused element.</returns>
        public override IUITechnologyElement GetFocusedElement(IntPtr handle)
        {
            return GetElement(InnerManager.GetFocusedElement(handle));
        }

        /// <summary>
        /// Gets the last invocation information for the active session.
        /// </summary>
        /// <returns>What the last invocation was.</returns>
        public override ILastInvocationInfo GetLastInvocationInfo()
        {
            return InnerManager.GetLastInvocationInfo();
        }

        /// <summary>
        /// Gets the sibling of the given element.
        /// </summary>
        /// <param name="element">The element whose sibling we
        /// retrieve.</param>
        /// <returns>The sibling of the element.</returns>
        public override IUITechnologyElement GetNextSibling(IUITechnologyElement element)
        {
            return GetElement(InnerManager.GetNextSibling(element.GetMSAAElement()));
        }

        /// <summary>
        /// Gets the parent of the given element.
        /// </summary>
        /// <param name="element">The element whose parent we compute.</param>
        /// <returns>The parent of the element.</returns>
        public override IUITechnologyElement GetParent(IUITechnologyElement element)
        {
            // Wrappers created by this extension keep their own parent, so no MSAA walk is needed
            // for them.
            var janusElement = element as JanusTechnologyElementBase;
            if (janusElement != null)
            {
                return janusElement._parent;
            }

            // The element must be ready before MSAA is asked for its parent.
            element.WaitForReady();
            IUITechnologyElement innerElement = element.GetMSAAElement();
            IUITechnologyElement msaaParent = InnerManager.GetParent(innerElement);
            // A null parent means the tree root was reached. It is passed back unchanged rather
            // than wrapped.
            if (msaaParent == null) return null;
            return GetElement(msaaParent);

        }

        /// <summary>
        /// Gets the previous sibling of the given element.
        /// </summary>
        /// <param name="element">The element whose sibling we retrieve.</param>
        /// <returns>The previous sibling.</returns>
        public override IUITechnologyElement GetPreviousSibling(IUITechnologyElement element)
        {
            return GetElement(InnerManager.GetPreviousSibling(element.GetMSAAElement()));
        }

        /// <summary>
        /// Gets a synchronization waiter for the given element for the specified
        /// event type.
        /// </summary>
        /// <param name="element">The element that raises the event.</param>
        /// <param name="eventType">The event type of interest.</param>
        /// <returns>An interface that is used to control
        /// how the synchronization works for a given event.</returns>
        [DebuggerStepThrough]
        public override IUISynchronizationWaiter GetSynchronizationWaiter(
            IUITechnologyElement element,
            UITestEventType eventType)
        {
            return InnerManager.GetSynchronizationWaiter(element.GetMSAAElement(), eventType);
        }

        /// <summary>
        /// Checks whether a native element matches the specified set of
        /// category attributes.
        /// </summary>
        /// <param name="element">The element to attempt to match.</param>
        /// <param name="parsedQueryIdCookie">The parsed query identifier cookie.</param>
        /// <param name="useEngine">True if the engine needs to be used.</param>
        /// <returns>True if the element matches, false otherwise.</returns>
        public override bool MatchElement(
            IUITechnologyElement element,
            object parsedQueryIdCookie,
            out bool useEngine)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Parses the query id string into something that can be used
        /// to find elements.
        /// </summary>
        /// <param name="queryElement">The identification string.</param>
        /// <param name="parsedQueryIdCookie">The parsed info.</param>
        /// <returns>A comparable representation, if one is needed.</returns>
        [DebuggerStepThrough]
        public override string ParseQueryId(
            string queryElement, out object parsedQueryIdCookie)
        {
            // The raw query string is kept as the cookie, and Search later reads the ControlType
            // property back out of it. Returning null means no comparable form is offered.
            parsedQueryIdCookie = queryElement;

            return null;
        }

        /// <summary>
        /// Processes mouse entering a specific window.
        /// </summary>
        /// <param name="handle">The window that we enter.</param>
        public override void ProcessMouseEnter(IntPtr handle)
        {
        }

        /// <summary>
        /// Removes a event handler.
        /// </summary>
        /// <param name="element">The element to which we add the event handler.</param>
        /// <param name="eventType">The event type.</param>
        /// <param name="eventSink">The event sink.</param>
        /// <returns>True if the handled is removed.</returns>
        public override bool RemoveEventHandler(
            IUITechnologyElement element,
            UITestEventType eventType,
            IUITestEventNotify eventSink)
        {
            return false;
        }

        /// <summary>
        /// Removes a global event handler.
        /// </summary>
        /// <param name="eventType">The event type.</param>
        /// <param name="eventSink">The event sink.</param>
        /// <returns>True if the handled is removed.</returns>
        public override bool RemoveGlobalEventHandler(
            UITestEventType eventType,
            IUITestEventNotify eventSink)
        {
            return false;
        }

        /// <summary>
        /// Performs a search for a native element that matches the category
        /// properties.
        /// </summary>
        /// <param name="parsedQueryIdCookie">The parsed query id cookie.</param>
        /// <param name="parentElement">The search root element.</param>
        /// <param name="maxDepth">The maximum depth.</param>
        /// <returns>The array with the found and matching elements.</returns>
        public override object[] Search(
            object parsedQueryIdCookie,
            IUITechnologyElement parentElement,
            int maxDepth)
        {
            // Concatenating with "" turns a null cookie into an empty string before it is parsed.
            string controlType = Utilities.GetPropertyValueFromQuery(parsedQueryIdCookie + "", "ControlType");

            JanusTechnologyElementBase element = parentElement as JanusTechnologyElementBase;

            if (element != null)
            {

                // Native elements are expected as an object array with the IAccessible at index 0.
                // Any other shape falls through to null.
                object[] nativeElement = element.NativeElement as object[];

                if (nativeElement != null && nativeElement.Length > 0)
                {
                    IAccessible accessible = nativeElement[0] as IAccessible;

                    if (accessible != null)
                    {
                        IUITechnologyElement foundElement;

                        if (string.Equals(controlType, "EDIT", StringComparison.OrdinalIgnoreCase)) //Search for the INNER Text Box
                        {
                            // The text box may sit one or two Text levels below the edit. The
                            // deepest one found is used.
                            IAccessible innerControl = Utilities.FindAccessibleChildrenByType(accessible, System.Windows.Forms.AccessibleRole.Text);
                            if (innerControl != null)
                            {
                                IAccessible innerControl2 = Utilities.FindAccessibleChildrenByType(innerControl, System.Windows.Forms.AccessibleRole.Text);
                                if (innerControl2 != null)
                                    innerControl = innerControl2;
                                if (innerControl != null)
                                {
                                    // Child id 0 in the pair refers to the accessible object
                                    // itself, not to one of its simple children.
                                    foundElement = GetElementFromNativeElement(new object[] { innerControl, 0 });
                                    if (foundElement != null)
                                        return new object[] { foundElement };
                                }
                            }
                        }
                        else if (string.Equals(controlType, Microsoft.VisualStudio.TestTools.UITesting.ControlType.ComboBox.Name, StringComparison.OrdinalIgnoreCase))//Search for the Combo
                        {
                            IAccessible innerControl = Utilities.FindAccessibleChildrenByType(accessible, System.Windows.Forms.AccessibleRole.ComboBox);
                            if (innerControl != null)
                            {
                                foundElement = GetElementFromNativeElement(new object[] { innerControl, 0 });
                                if (foundElement != null)
                                    return new object[] { foundElement };
                            }
                        }
                        else if (string.Equals(controlType, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Button.Name, StringComparison.OrdinalIgnoreCase))//Search for Edit Button
                        {
                            // The edit button is a sibling of the edit, not its child, so the
                            // search moves up to the parent first. The dynamic call reads
                            // accParent through late-bound COM.
                            dynamic editControl = accessible;
                            accessible = editControl.accParent;

                            IAccessible innerControl = Utilities.FindAccessibleChildrenByType(accessible, System.Windows.Forms.AccessibleRole.PushButton);
                          
                            
                            if (innerControl != null)
                            {
                                foundElement = GetElementFromNativeElement(new object[] { innerControl, 0 });
                                if (foundElement != null)
                                    return new object[] { foundElement };
                            }
                        }


                    }
                }
            }


            // Null is returned when the root is not a wrapper, the control type is not handled, or
            // no matching part was found.
            return null;
        }

        /// <summary>
        /// Starts the session.
        /// </summary>
        /// <param name="recordingSession">True if this is the recording session.</param>
        public override void StartSession(bool recordingSession)
        {
        }

        /// <summary>
        /// Stops the session if one is in place.
        /// </summary>
        public override void StopSession()
        {
        }


        /// <summary>
        /// This maps a raw MSAA element to the wrapper testers use. Null input gives null.
        /// </summary>
        internal UITechnologyElement GetElement(IUITechnologyElement innerElement)
        {
            if (innerElement == null)
                return null;

            // Edit, ComboBox and Button elements hosted in an edit-base window become cached
            // wrappers. Edit and ComboBox share the same wrapper type.
            if (innerElement.WindowHandle.IsEditBase())
            {
                if (this._createdElements == null)
                {
                    this._createdElements = new Dictionary<IUITechnologyElement, JanusTechnologyElementBase>();

                }



                if (string.Equals(innerElement.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Edit.Name, StringComparison.OrdinalIgnoreCase) ||
                   string.Equals(innerElement.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.ComboBox.Name, StringComparison.OrdinalIgnoreCase) )
                {
                    if (_createdElements.ContainsKey(innerElement))
                    {
                        return _createdElements[innerElement];
                    }
                    else
                    {
                        var item = new JanusEditElement(this, (innerElement) );
                        _createdElements.Add(innerElement, item);
                        return item;

                    }
                }
                else if (string.Equals(innerElement.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Button.Name, StringComparison.OrdinalIgnoreCase))
                {
                    if (_createdElements.ContainsKey(innerElement))
                    {
                        return _createdElements[innerElement];
                    }
                    else
                    {
                        var item = new JanusEditBoxButton(this, (innerElement) );
                        _createdElements.Add(innerElement, item);
                        return item;

                    }
                }
                else if (string.Equals(innerElement.ControlTypeName, Microsoft.VisualStudio.TestTools.UITesting.ControlType.Window.Name, StringComparison.OrdinalIgnoreCase)) //This is for the EDIT BOX 
                {
                    // The edit-base window itself stays unwrapped, so the container built in
                    // ConvertToThisTechnology is the element that represents it.
                    return innerElement as UITechnologyElement;
                }
            }
            else
            {

                // Outside an edit-base window, only the inner text box and combo drop-down windows
                // get wrappers, and these are not cached.
                if (innerElement.WindowHandle.IsEditBaseInnerControl()) //Gets the inner Textbox Control of the JanusEdit
                    return new EditInnerTextBoxElement(this, innerElement);
                else if (innerElement.WindowHandle.IsDropDownInCombo())
                    return new ComboDropDownElement(this, innerElement);
            }

            // Any other element is returned as it is. This is null if it is not a
            // UITechnologyElement.
            return innerElement as UITechnologyElement;
        }
        #endregion Methods

        #region IJanusTechnologyManager Members


        /// <summary>
        /// The explicit interface members forward to the internal ones, so wrapper classes can
        /// reach the mapping and the MSAA manager through IJanusTechnologyManager.
        /// </summary>
        UITechnologyElement IJanusTechnologyManager.GetElement(IUITechnologyElement innerElement)
        {
            return GetElement(innerElement);
        }

        UITechnologyManager IJanusTechnologyManager.InnerManager
        {
            get { return InnerManager; }
        }

        #endregion
    }
}
