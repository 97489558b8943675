/*
 * Exposes the grid to the coded UI test framework as its own technology by wrapping the MSAA
 * technology manager. Element requests go to the inner manager, and each result passes through
 * GetElement, which picks a wrapper class from the window handle or the control type name.
 * Elements handed back in are unwrapped with Utilities.GetMSAAElement before going inward.
 * ParseQueryId keeps the raw query string as the cookie, and Search reads the control type and
 * name from it to find a single child through the accessible object.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace Janus.Windows.GridEX.UITestExtension
{
    [ComVisible(true)]
    public sealed class GridEXTechnologyManager : UITechnologyManager, IJanusTechnologyManager
    {
        public GridEXTechnologyManager()
            :base()
        {
            this.SetTechnologyManagerProperty(
                UITechnologyManagerProperty.SupportSynchronizationEvents, true);
            this.SetTechnologyManagerProperty(
                UITechnologyManagerProperty.SupportDragAndDrop,
                true);
        }

        public override string TechnologyName
        {
            get { return Utilities.GridEXTechnologyName; }
        }

        /// <summary>
        /// The manager is looked up once from Playback by the MSAA technology name and reused
        /// afterwards. Every delegating member below goes through this property.
        /// </summary>
        internal UITechnologyManager InnerManager
        {
            get
            {
                if (innerManager == null)
                {
                    innerManager = Microsoft.VisualStudio.TestTools.UITesting.Playback.GetCoreTechnologyManager(Utilities.MSAATechnologyName);
                }
                return innerManager;
            }
        }
        private UITechnologyManager innerManager;

        /// <summary>
        /// A window is claimed only when the inner manager rates it above DefaultSupport and
        /// Utilities.IsGridEX, IsGridEXEdit or IsDropDownInCell is true for its handle. For
        /// example, a grid window rated exactly DefaultSupport still gets NoSupport, while one
        /// rated higher gets 200.
        /// </summary>
        public override int GetControlSupportLevel(IntPtr windowHandle)
        {

            int supportLevel = InnerManager.GetControlSupportLevel(windowHandle);
            
                if (supportLevel > (int)ControlSupportLevel.DefaultSupport && 
                    (Utilities.IsGridEX(windowHandle) || Utilities.IsGridEXEdit(windowHandle)
                    || Utilities.IsDropDownInCell(windowHandle)
                    ))
                {                    
                  
                    return 200;

                }

                return (int)ControlSupportLevel.NoSupport;
            
        }


        /// <summary>
        /// The Get members below share one pattern: they ask the inner manager, then wrap the
        /// result with GetElement, which turns null into null.
        /// </summary>
        public override IUITechnologyElement GetElementFromNativeElement(object nativeElement)
        {
            return GetElement(InnerManager.GetElementFromNativeElement(nativeElement));
        }

        public override IUITechnologyElement GetElementFromPoint(int pointX, int pointY)
        {
            return GetElement(InnerManager.GetElementFromPoint(pointX, pointY));
        }

        public override IUITechnologyElement GetElementFromWindowHandle(IntPtr handle)
        {
            return this.GetElement(InnerManager.GetElementFromWindowHandle(handle));
        }

        public override IUITechnologyElement GetFocusedElement(IntPtr handle)
        {
            return this.GetElement(InnerManager.GetFocusedElement(handle));
        }

        public override ILastInvocationInfo GetLastInvocationInfo()
        {
            
            return InnerManager.GetLastInvocationInfo();
        }

        /// <summary>
        /// Incoming elements may be wrappers, so they are unwrapped to their MSAA element before
        /// the inner manager walks siblings; the sibling found is wrapped again.
        /// </summary>
        public override IUITechnologyElement GetNextSibling(IUITechnologyElement element)
        {
           
            return GetElement(InnerManager.GetNextSibling(Utilities.GetMSAAElement(element)));
        }

        public override IUITechnologyElement GetPreviousSibling(IUITechnologyElement element)
        {
          
            return GetElement(InnerManager.GetPreviousSibling(Utilities.GetMSAAElement(element) ));
        }

        /// <summary>
        /// The waiter comes from the inner manager for the unwrapped element and is returned
        /// unwrapped.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public override IUISynchronizationWaiter GetSynchronizationWaiter(IUITechnologyElement element, UITestEventType eventType)
        {
            return InnerManager.GetSynchronizationWaiter(Utilities.GetMSAAElement(element), eventType);
        }

        /// <summary>
        /// This returns null and keeps the whole query string as the cookie, so Search later
        /// receives the raw text and extracts properties from it itself.
        /// </summary>
        public override string ParseQueryId(string queryElement, out object parsedQueryIdCookie)
        {
            parsedQueryIdCookie = queryElement;
            return null;
        }

        public override void ProcessMouseEnter(IntPtr handle)
        {
            
        }

        public override void CancelStep()
        {
            
        }

        /// <summary>
        /// If the inner manager recognizes the native element, the element is taken over at level
        /// 200. Otherwise the inner manager's own conversion decides both the element and the
        /// level, and the result is wrapped. A null elementToConvert throws before either path.
        /// </summary>
        public override IUITechnologyElement ConvertToThisTechnology(IUITechnologyElement elementToConvert, out int supportLevel)
        {
            IUITechnologyElement msaaElement = InnerManager.GetElementFromNativeElement(elementToConvert.NativeElement);
           
            if (msaaElement != null)
            {
                supportLevel = 200;
                return this.GetElement(msaaElement);
            }
            else
            {
                return this.GetElement(InnerManager.ConvertToThisTechnology(elementToConvert, out supportLevel));
            }
        }

        /// <summary>
        /// All four event-hook members return false, which declines per-element and global event
        /// registration.
        /// </summary>
        public override bool AddEventHandler(IUITechnologyElement element, UITestEventType eventType, IUITestEventNotify eventSink)
        {
            return false;
        }

        public override bool RemoveEventHandler(IUITechnologyElement element, UITestEventType eventType, IUITestEventNotify eventSink)
        {
            return false;
        }

        public override bool AddGlobalEventHandler(UITestEventType eventType, IUITestEventNotify eventSink)
        {
            return false;
        }

        public override bool RemoveGlobalEventHandler(UITestEventType eventType, IUITestEventNotify eventSink)
        {
            return false;
        }

        public override void StartSession(bool recordingSession)
        {
            
        }

        public override void StopSession()
        {
            
        }

        /// <summary>
        /// MatchElement and GetChildren throw NotSupportedException, so element-by-element matching
        /// or child enumeration through this manager fails. Search is the lookup path implemented
        /// here.
        /// </summary>
        public override bool MatchElement(IUITechnologyElement element, object parsedQueryIdCookie, out bool useEngine)
        {
            throw new NotSupportedException();
        }

        public override IEnumerator GetChildren(IUITechnologyElement element, object parsedQueryIdCookie)
        {
            throw new NotSupportedException();
        }
        /// <summary>
        /// Any JanusTechnologyElementBase returns its stored _parent as it is, even when that is
        /// null, without asking the inner manager.
        /// </summary>
        public override IUITechnologyElement GetParent(IUITechnologyElement element)
        {
          
                    JanusTechnologyElementBase janusElement = element as JanusTechnologyElementBase;
                    if (janusElement != null)
                    {
                        return janusElement._parent;
                    }

                    // Other elements are waited on until ready and unwrapped, and then their MSAA
                    // parent is wrapped; a null MSAA parent gives null.
                    element.WaitForReady();

                    IUITechnologyElement msaaElement = Utilities.GetMSAAElement(element);
                  
                IUITechnologyElement msaaParent = InnerManager.GetParent(msaaElement);
                if (msaaParent == null)
                {
                    return null;
                }
                
                return GetElement(msaaParent);
      
        }

        /// <summary>
        /// This finds at most one element: the child that Utilities.FindAccessibleChildrenByName
        /// returns for the queried name and row number, wrapped as a technology element. Any
        /// missing piece gives null rather than an empty array: a parent that is not a
        /// JanusTechnologyElement, a native element that is not a non-empty array, a first item
        /// that is not accessible, or no child found.
        /// </summary>
        public override object[] Search(object parsedQueryIdCookie, IUITechnologyElement parentElement, int maxDepth)
        {
            // Concatenating with an empty string turns a null cookie into an empty query instead
            // of failing.
            string controlType = Utilities.GetPropertyValueFromQuery(parsedQueryIdCookie + "", "ControlType");
            string name = Utilities.GetPropertyValueFromQuery(parsedQueryIdCookie + "", "Name");
            int rowNumber = -1;
            // For rows named like "Row12", the number is pulled out, giving rowNumber = 12. Every
            // other query keeps rowNumber at -1.
            if (controlType != null && string.Equals(controlType, "Row", StringComparison.OrdinalIgnoreCase))
            {
                string posPattern = "Row[0-9][0-9]*";
                Match m = Regex.Match(name + "", posPattern);
                // The match must cover the whole name, so "Row12x" fails the equality check and
                // keeps -1. The pattern itself is case-sensitive, so "row12" does not match even
                // though the control type compare ignores case.
                if (m.Success && string.Equals(m.Value, name, StringComparison.OrdinalIgnoreCase))
                {
                  
                    // Leading zeros are accepted, so "Row007" gives 7. A number too large for an
                    // int makes TryParse fail, which leaves -1.
                    string numberPart = name.Substring(3); //Row[0-9]+
                    int number = -1;
                    if (Int32.TryParse(numberPart, out number))
                    {
                        rowNumber = number;
                    }
                }
            }


            JanusTechnologyElement janusRoot = parentElement as JanusTechnologyElement;
            if (janusRoot != null)
            {
                object[] nativeElement = janusRoot.NativeElement as object[];    
                if (nativeElement != null && nativeElement.Length > 0)
                {

                    Accessibility.IAccessible oleWindow = nativeElement[0] as Accessibility.IAccessible;
                    if (oleWindow != null)
                    {
                        Accessibility.IAccessible foundChild = Utilities.FindAccessibleChildrenByName(oleWindow, rowNumber, name);
                      
                        if (foundChild != null)
                        {
                            // The child is wrapped as a two-item array holding the accessible
                            // object and 0. This is the shape the element classes read at index 0
                            // and the property provider's Length > 1 check accepts.
                            object foundElement = GetElementFromNativeElement(new object[] { foundChild, 0 });
                            if (foundElement != null)
                            {
                                return new object[] { foundElement };
                            }
                        }
                    }

                }
            }

            return null;
        }
        /// <summary>
        /// Chooses the wrapper class for an MSAA element, and null in gives null out. The
        /// window-handle checks come first, so anything in the cell editor or a cell drop-down
        /// becomes CellEditorElement or CellDropDownElement whatever its control type. After that
        /// the control type name decides, compared without regard to case.
        /// </summary>
        internal UITechnologyElement GetElement(IUITechnologyElement innerElement)
        {
            if (innerElement == null) return null;

            if (Utilities.IsGridEXEdit(innerElement.WindowHandle))
            {
                return new CellEditorElement(this, innerElement);
            }
            if (Utilities.IsDropDownInCell(innerElement.WindowHandle))
            {
                return new CellDropDownElement(this, innerElement);
            }
            if (string.Equals(innerElement.ControlTypeName, ControlType.Window.Name, StringComparison.OrdinalIgnoreCase) || 
                string.Equals(innerElement.ControlTypeName, ControlType.Client.Name, StringComparison.OrdinalIgnoreCase))
            {
                return new GridEXElement(this, innerElement);
            }
            if (string.Equals(innerElement.ControlTypeName, ControlType.Table.Name, StringComparison.OrdinalIgnoreCase))
            {
                return new GridEXTableElement(this, innerElement); 
            }
            if (string.Equals(innerElement.ControlTypeName, ControlType.Row.Name, StringComparison.OrdinalIgnoreCase))
            {
                return new GridEXRowElement(this, innerElement); 
            }
            if (string.Equals(innerElement.ControlTypeName, ControlType.Cell.Name, StringComparison.OrdinalIgnoreCase))
            {

                return new GridEXCellElement(this, innerElement);             
            }
            // This check must stay ahead of the general Button case below; otherwise a button
            // named ExpandButton would become a GridEXButtonElement instead of a row-expand
            // element.
            if (string.Equals(innerElement.ControlTypeName, ControlType.Button.Name, StringComparison.OrdinalIgnoreCase)
                && string.Equals(innerElement.Name, "ExpandButton", StringComparison.OrdinalIgnoreCase)
                 )
            {
                return new GridEXRowExpandElement(this, innerElement); 
            }

            if (string.Equals(innerElement.ControlTypeName, ControlType.ColumnHeader.Name, StringComparison.OrdinalIgnoreCase))
            {
                return new GridEXColumnHeaderElement(this, innerElement);  
            }
            // Buttons with any other name and the DropDownButton type name land here. Anything not
            // matched so far falls back to a plain JanusTechnologyElement.
            if (string.Equals(innerElement.ControlTypeName, "DropDownButton", StringComparison.OrdinalIgnoreCase)
                || string.Equals(innerElement.ControlTypeName, ControlType.Button.Name, StringComparison.OrdinalIgnoreCase))
            {
                return new GridEXButtonElement(this, innerElement); 
            }
            return new JanusTechnologyElement(this, innerElement);
            
            
        }


        #region IJanusTechnologyManager Members

        /// <summary>
        /// The interface members forward to the internal GetElement and InnerManager, so callers
        /// typed against IJanusTechnologyManager get the same wrapping and the same cached inner
        /// manager.
        /// </summary>
        UITechnologyElement IJanusTechnologyManager.GetElement(IUITechnologyElement innerElement)
        {
             return GetElement(innerElement); 
        }

        UITechnologyManager IJanusTechnologyManager.InnerManager
        {
            get
            {
                return InnerManager;
            }
        }

        #endregion

    }
}
