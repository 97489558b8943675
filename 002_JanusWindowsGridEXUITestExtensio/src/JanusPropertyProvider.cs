/*
 * Supplies property handling for controls of the grid technology. It claims those controls,
 * answers the cell Value property directly from the cell's accessible object, and sends other
 * property requests to the core provider for a copied MSAA control or to a live MSAA control. A
 * per-instance flag is set around each delegation so that this provider reports no support while
 * one is in progress. It also maps grid control types to their specialized control classes and
 * property-name classes.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.HtmlControls;
using Microsoft.VisualStudio.TestTools.UITesting.WinControls;
using Accessibility;
using Microsoft.VisualStudio.TestTools.UITest.Common;


namespace Janus.Windows.GridEX.UITestExtension
{
    class JanusPropertyProvider : UITestPropertyProvider
    {


        /// <summary>
        /// This returns 200 only for grid-technology controls and only while no delegation is
        /// running. During a delegation it returns 0, so a support query made inside that call
        /// cannot pick this provider again.
        /// </summary>
        public override int GetControlSupportLevel(UITestControl uiTestControl)
        {
            if (!isInThisProvider && string.Equals(uiTestControl.TechnologyName, Utilities.GridEXTechnologyName, StringComparison.OrdinalIgnoreCase))
            {
                return 200;
            }

            return 0;
        }

        /// <summary>
        /// Set to true just before work is handed to the inner provider or a live MSAA control, and
        /// reset in a finally block, so an exception there does not leave the provider switched
        /// off.
        /// </summary>
        private bool isInThisProvider = false;

        static Dictionary<string, string> uiTestControlProperties;

        /// <summary>
        /// On the first call this builds a case-insensitive key set of the base UITestControl
        /// property names; for example, "name" and "Name" both match. Get/SetPropertyValue refuse
        /// these names with NotSupportedException.
        /// </summary>
        private static bool IsUITestControlProperty(string propertyName)
        {
            if (uiTestControlProperties == null)
            {
                uiTestControlProperties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                uiTestControlProperties.Add(UITestControl.PropertyNames.BoundingRectangle, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.ClassName, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.ControlType,null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.Enabled,null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.Exists,null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.FriendlyName, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.HasFocus, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.Instance, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.IsTopParent, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.MaxDepth, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.Name, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.NativeElement, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.QueryId, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.TechnologyName, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.TopParent, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.UITechnologyElement, null);
                uiTestControlProperties.Add(UITestControl.PropertyNames.WindowHandle, null);
            }
            return uiTestControlProperties.ContainsKey(propertyName);
        }

        /// <summary>
        /// Throws InvalidOperationException when Playback has not been initialized; otherwise it
        /// returns the core provider that Playback picks for the given control.
        /// </summary>
        private static UITestPropertyProvider GetInnerProvider(UITestControl control)
        {
           

            if (!Microsoft.VisualStudio.TestTools.UITesting.Playback.IsInitialized)
            {
                throw new InvalidOperationException();
            }
            return Microsoft.VisualStudio.TestTools.UITesting.Playback.GetCorePropertyProvider(control);
        }

        /// <summary>
        /// The names are those the core provider lists for a copy made by
        /// Utilities.GetCopiedMSAAControl, not for the grid control itself.
        /// </summary>
        public override ICollection<string> GetPropertyNames(UITestControl uiTestControl)
        {
            isInThisProvider = true;
            try
            {

                UITestControl copiedCtrl = Utilities.GetCopiedMSAAControl(uiTestControl);
               
                return GetInnerProvider(copiedCtrl).GetPropertyNames(copiedCtrl);

            }
            finally
            {
                isInThisProvider = false;
            }
        }

        private static UITestPropertyDescriptor _cellValuePropertyDescriptor = null; 
        /// <summary>
        /// One shared descriptor for the cell Value property, created on first use, describing a
        /// readable and writable string.
        /// </summary>
        private static UITestPropertyDescriptor CellValuePropertyDescriptor
        {
            get {
                 if (_cellValuePropertyDescriptor == null)
                {
                    _cellValuePropertyDescriptor = new UITestPropertyDescriptor(typeof(string), UITestPropertyAttributes.Readable | UITestPropertyAttributes.Writable);
                }
                return _cellValuePropertyDescriptor;
            }
        }


        /// <summary>
        /// A cell's Value property is answered here without delegating. Every other request goes to
        /// the core provider for the copied MSAA control, with the support flag raised for the
        /// duration.
        /// </summary>
        public override UITestPropertyDescriptor GetPropertyDescriptor(UITestControl uiTestControl, string propertyName)
        {
            if (uiTestControl.ControlType == ControlType.Cell &&
                string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase)
                    ){
                return CellValuePropertyDescriptor;            
            }
            isInThisProvider = true;
            try
            {
                UITestControl copiedCtrl = Utilities.GetCopiedMSAAControl(uiTestControl);
                return GetInnerProvider(copiedCtrl).GetPropertyDescriptor(copiedCtrl, propertyName);

            }
            finally
            {
                isInThisProvider = false;
            }
        }
        /// <summary>
        /// A cell's Value is read directly when the control is a WinGridEXCell in a grid window and
        /// its native element is an object array of more than one item whose first item is
        /// accessible. In that case a null accessible value becomes an empty string. A request that
        /// misses any condition goes on: base control property names are refused, and the rest are
        /// read from a live MSAA version of the control.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        public override object GetPropertyValue(UITestControl uiTestControl, string propertyName)
        {
            if (string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase) && Utilities.IsGridEX(uiTestControl.WindowHandle))
            {
                WinGridEXCell cellControl = uiTestControl as WinGridEXCell;
                if (cellControl != null)
                {
                    object[] nativeElement = uiTestControl.NativeElement as object[];
                    if (nativeElement != null && nativeElement.Length > 1)
                    {

                        Accessibility.IAccessible cell = nativeElement[0] as Accessibility.IAccessible;                      
                        if (cell != null)
                        {
                            return cell.get_accValue(Missing.Value) ?? "";
                        }

                    }                    
                }
            }
            if (IsUITestControlProperty(propertyName))
            {
                throw new NotSupportedException();
            }
            isInThisProvider = true;
            try
            {
                UITestControl liveMsaaControl = Utilities.GetLiveMSAAControl(uiTestControl);
                return liveMsaaControl.GetProperty(propertyName);

            }
            finally
            {
                isInThisProvider = false;
            }
        }

        /// <summary>
        /// This mirrors GetPropertyValue. The same conditions route a cell Value write to the
        /// accessible object, base control property names are refused, and everything else is
        /// written through a live MSAA control.
        /// </summary>
        public override void SetPropertyValue(UITestControl uiTestControl, string propertyName, object propertyValue)
        {
            if (string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase) && Utilities.IsGridEX(uiTestControl.WindowHandle))
            {
                WinGridEXCell cellControl = uiTestControl as WinGridEXCell;
                if (cellControl != null)
                {
                    object[] nativeElement = uiTestControl.NativeElement as object[];
                    if (nativeElement != null && nativeElement.Length > 1)
                    {

                        Accessibility.IAccessible cell = nativeElement[0] as Accessibility.IAccessible;
                        if (cell != null)
                        {
                            // Concatenation turns the value into text, so 42 is written as "42"
                            // and null as an empty string.
                            cell.set_accValue(Missing.Value, propertyValue + "");
                            return;
                        }

                    }

                }
            }

            if (IsUITestControlProperty(propertyName))
            {
                throw new NotSupportedException();
            }
            isInThisProvider = true;
            try
            {
                UITestControl liveMsaaControl = Utilities.GetLiveMSAAControl(uiTestControl);
                liveMsaaControl.SetProperty(propertyName, propertyValue);

            }
            finally
            {
                isInThisProvider = false;
            }
        }

        /// <summary>
        /// No predefined search properties are offered for any specialized class.
        /// </summary>
        public override string[] GetPredefinedSearchProperties(Type specializedClassType)
        {
            return null;
        }

        /// <summary>
        /// Only a SetValueAction on a cell maps to a property, the cell Value property name. Any
        /// other action or control type gives null.
        /// </summary>
        public override string GetPropertyForAction(UITestControl uiTestControl, UITestAction action)
        {
            // SetValueAction
            if (uiTestControl.ControlType == ControlType.Cell)
            {
                if (action as SetValueAction != null)
                {
                    return global::Microsoft.VisualStudio.TestTools.UITesting.WinControls.WinCell.PropertyNames.Value;
                }
            }
     
            return null;          
        }

        /// <summary>
        /// Not supported for any control or state, so callers get NotSupportedException.
        /// </summary>
        public override string[] GetPropertyForControlState(UITestControl uiTestControl, Microsoft.VisualStudio.TestTools.UITest.Extension.ControlStates uiState, out bool[] stateValues)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Maps grid-technology controls to their specialized classes by control type, using
        /// WinGridEXElement for any other type; controls of another technology get
        /// NotSupportedException. Keep this mapping in step with GetPropertyNamesClassType below,
        /// which pairs each class with its PropertyNames type.
        /// </summary>
        public override Type GetSpecializedClass(UITestControl uiTestControl)
        {
                if (string.Equals(uiTestControl.TechnologyName, Utilities.GridEXTechnologyName, StringComparison.OrdinalIgnoreCase))
                {
                    if (uiTestControl.ControlType == ControlType.Table)
                    {
                        return typeof(WinGridEXTable);
                    }
                    if (uiTestControl.ControlType == ControlType.Row)
                    {
                        return typeof(WinGridEXRow);
                    }
                    if (uiTestControl.ControlType == ControlType.Cell)
                    {
                        return typeof(WinGridEXCell);
                    }
                    if (uiTestControl.ControlType == ControlType.Window)
                    {
                        return typeof(WinGridEX);
                    }
                    if (uiTestControl.ControlType == ControlType.ColumnHeader)
                    {

                        return typeof(WinGridEXColumnHeader);
                    }

                    return typeof(WinGridEXElement);
                }

                    throw new NotSupportedException();
        }
        /// <summary>
        /// This uses the same control-type cases as GetSpecializedClass and returns each class's
        /// nested PropertyNames type. WinGridEXElement.PropertyNames is the fallback, and other
        /// technologies get NotSupportedException.
        /// </summary>
        public override Type GetPropertyNamesClassType(UITestControl uiTestControl)
        {
             if (string.Equals(uiTestControl.TechnologyName, Utilities.GridEXTechnologyName, StringComparison.OrdinalIgnoreCase))
            {
                if (uiTestControl.ControlType == ControlType.Table)
                {
                    return typeof(WinGridEXTable.PropertyNames);
                }
                if (uiTestControl.ControlType == ControlType.Window)
                {
                    return typeof(WinGridEX.PropertyNames);
                }
                if (uiTestControl.ControlType == ControlType.Row)
                {
                    return typeof(WinGridEXRow.PropertyNames);
                }
                if (uiTestControl.ControlType == ControlType.Cell)
                {
                    return typeof(WinGridEXCell.PropertyNames);
                }

                if (uiTestControl.ControlType == ControlType.ColumnHeader)
                {
                    return typeof(WinGridEXColumnHeader.PropertyNames);
                }
                return typeof(WinGridEXElement.PropertyNames);
            }
            throw new NotSupportedException();   
        }


    }
}
