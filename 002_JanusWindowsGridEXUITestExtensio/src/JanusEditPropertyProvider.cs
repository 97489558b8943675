/*
 * Gives the coded UI test framework property access for controls of the Janus edit technology. It
 * claims those controls at support level 200 and hands most of the work to the framework's MSAA
 * handling. Property names and descriptors come from the core provider for a copied MSAA control.
 * Values are read and written through a live MSAA control. Combo boxes gain an extra "Value"
 * property, served straight from the first IAccessible in their native element. Each delegating
 * call sets isInThisProvider around the inner call, and GetControlSupportLevel answers 0 while it
 * is set.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Accessibility;
using Microsoft.VisualStudio.TestTools.UITest.Common;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;
using Microsoft.VisualStudio.TestTools.UITesting.WinControls;

namespace Janus.Windows.GridEX.UITestExtension
{
  internal class JanusEditPropertyProvider : UITestPropertyProvider
  {
    private static UITestPropertyDescriptor _valueProperty;
    /// <summary>
    /// Re-entrancy flag, set only while a delegated call runs and cleared in finally. While it is
    /// true, GetControlSupportLevel returns 0, so this provider does not claim the control again
    /// during the nested lookup.
    /// </summary>
    private bool isInThisProvider;
    /// <summary>
    /// Filled lazily by IsUITestControlProperty; only its keys are used and every value is null.
    /// </summary>
    private static Dictionary<string, string> uiTestControlProperties;
    /// <summary>
    /// Returns 200 for controls whose TechnologyName matches Utilities.EditControlsTechnologyName,
    /// ignoring case. Returns 0 for any other control, and for every control while a delegated call
    /// is in progress on this instance.
    /// </summary>
    public override int GetControlSupportLevel(UITestControl uiTestControl)
    {
      if (!isInThisProvider && string.Equals(uiTestControl.TechnologyName, Utilities.EditControlsTechnologyName, StringComparison.OrdinalIgnoreCase))
        return 200;
      return 0;
    }

    public override ICollection<string> GetPropertyNames(UITestControl uiTestControl)
    {
      isInThisProvider = true;
      try
      {
        UITestControl copiedMsaaControl = Utilities.GetCopiedMSAAControl(uiTestControl);
        // The names come from the core provider chosen for the copied control, not from this
        // provider.
        ICollection<string> propertyNames = GetInnerProvider(copiedMsaaControl).GetPropertyNames(copiedMsaaControl);
        // Only combo boxes get the extra name. For example, inner names {Text, Name} become {Text,
        // Name, Value} for a ComboBox but are returned unchanged for an Edit.
        if (uiTestControl.ControlType != ControlType.ComboBox)
          return propertyNames;
        List<string> stringList = new List<string>();
        foreach (string str in propertyNames)
          stringList.Add(str);
        stringList.Add("Value");
        return stringList;
      }
      catch (Exception)
      {
        // Any failure yields null instead of a partial list. This includes the
        // InvalidOperationException that GetInnerProvider throws when playback is not initialized.
        return null;
      }
      finally
      {
        this.isInThisProvider = false;
      }
    }

    public override UITestPropertyDescriptor GetPropertyDescriptor(UITestControl uiTestControl, string propertyName)
    {
      // A ComboBox's Value is answered from the shared descriptor without touching the inner
      // provider or the flag. Any other name, or Value on another control type, is delegated.
      if (uiTestControl.ControlType == ControlType.ComboBox && string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase))
        return JanusEditPropertyProvider.ValuePropertyDescriptor;
      this.isInThisProvider = true;
      try
      {
        UITestControl copiedMsaaControl = Utilities.GetCopiedMSAAControl(uiTestControl);
        return GetInnerProvider(copiedMsaaControl).GetPropertyDescriptor(copiedMsaaControl, propertyName);
      }
      catch
      {
        // Any exception from the copy or from the inner provider turns into a null descriptor.
        return null;
      }
      finally
      {
        this.isInThisProvider = false;
      }
    }

    public override object GetPropertyValue(UITestControl uiTestControl, string propertyName)
    {
      // The Value shortcut needs a WinJanusComboBox whose NativeElement is an object array of at
      // least two entries with an IAccessible first. If any check fails, the request falls through
      // to the general path below.
      if (string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase) && (uiTestControl as WinJanusComboBox) != null)
      {
        object[] objArray = uiTestControl.NativeElement as object[];
        if (objArray != null && objArray.Length > 1)
        {
          IAccessible acc = objArray[0] as IAccessible;
          // Child id 0 addresses the accessible object itself; a null value is returned as an
          // empty string.
          if (acc != null)
            return acc.accValue[0] ?? "";
        }
      }
      // Standard UITestControl properties such as Name or BoundingRectangle are refused with
      // NotSupportedException rather than read through MSAA.
      if (JanusEditPropertyProvider.IsUITestControlProperty(propertyName))
        throw new NotSupportedException();
      this.isInThisProvider = true;
      try
      {
        // Unlike the name and descriptor lookups, there is no catch here: exceptions reach the
        // caller, and finally only resets the flag.
        UITestControl liveMsaaControl = Utilities.GetLiveMSAAControl(uiTestControl);
        return liveMsaaControl.GetProperty(propertyName);
      }
      finally
      {
        this.isInThisProvider = false;
      }
    }

    public override void SetPropertyValue(UITestControl uiTestControl, string propertyName, object propertyValue)
    {
      if (string.Equals(propertyName, "Value", StringComparison.OrdinalIgnoreCase) && (uiTestControl as WinJanusComboBox) != null)
      {
        object[] objArray = uiTestControl.NativeElement as object[];
        if (objArray != null && objArray.Length > 1)
        {
          IAccessible acc = objArray[0] as IAccessible;
          if (acc != null)
          {
            // string.Concat turns the value into text: null becomes an empty string and 5 becomes
            // "5".
            acc.set_accValue(0, string.Concat(propertyValue));
            return;
          }
        }
      }
      // Same refusal rule as in GetPropertyValue.
      if (JanusEditPropertyProvider.IsUITestControlProperty(propertyName))
        throw new NotSupportedException();
      this.isInThisProvider = true;
      try
      {
        UITestControl liveMsaaControl = Utilities.GetLiveMSAAControl(uiTestControl);
        liveMsaaControl.SetProperty(propertyName, propertyValue);
      }
      finally
      {
        this.isInThisProvider = false;
      }
    }

    /// <summary>
    /// Maps the edit technology's control types to wrapper classes: Edit to WinJanusEdit, ComboBox
    /// to WinJanusComboBox, and any other type of that technology to WinJanusEditButton. Other
    /// technologies throw NotSupportedException.
    /// </summary>
    public override Type GetSpecializedClass(UITestControl uiTestControl)
    {
      if (string.Equals(uiTestControl.TechnologyName, Utilities.EditControlsTechnologyName, StringComparison.OrdinalIgnoreCase))
      {
        if (uiTestControl.ControlType == ControlType.Edit)
          return typeof (WinJanusEdit);
        if (uiTestControl.ControlType == ControlType.ComboBox)
          return typeof (WinJanusComboBox);
        return typeof (WinJanusEditButton);
      }
      throw new NotSupportedException();
    }

    /// <summary>
    /// Mirrors GetSpecializedClass, so each wrapper class is paired with its own PropertyNames
    /// type.
    /// </summary>
    public override Type GetPropertyNamesClassType(UITestControl uiTestControl)
    {
      if (string.Equals(uiTestControl.TechnologyName, Utilities.EditControlsTechnologyName, StringComparison.OrdinalIgnoreCase))
      {
        if (uiTestControl.ControlType == ControlType.Edit)
          return typeof (WinJanusEdit.PropertyNames);
        if (uiTestControl.ControlType == ControlType.ComboBox)
          return typeof (WinJanusComboBox.PropertyNames);
        return typeof (WinJanusEditButton.PropertyNames);
      }
      throw new NotSupportedException();
    }

    public override string[] GetPredefinedSearchProperties(Type specializedClassType)
    {
      return null;
    }

    /// <summary>
    /// A SetValueAction is recorded against Text for edits and against Value for combo boxes; Value
    /// is the property SetPropertyValue writes through IAccessible. Other actions or control types
    /// give null.
    /// </summary>
    public override string GetPropertyForAction(UITestControl uiTestControl, UITestAction action)
    {
      if ((action as SetValueAction) != null)
      {
        if (uiTestControl.ControlType == ControlType.Edit)
          return WinEdit.PropertyNames.Text;
        if (uiTestControl.ControlType == ControlType.ComboBox)
          return WinJanusComboBox.PropertyNames.Value;
      }
      return null;
    }

    public override string[] GetPropertyForControlState(UITestControl uiTestControl, ControlStates uiState, out bool[] stateValues)
    {
      throw new NotSupportedException();
    }

    /// <summary>
    /// Created on first use and then shared by every instance as a readable and writable string
    /// property.
    /// </summary>
    private static UITestPropertyDescriptor ValuePropertyDescriptor
    {
      get
      {
        if (JanusEditPropertyProvider._valueProperty == null)
          JanusEditPropertyProvider._valueProperty = new UITestPropertyDescriptor(typeof (string), UITestPropertyAttributes.Readable | UITestPropertyAttributes.Writable);
        return JanusEditPropertyProvider._valueProperty;
      }
    }

    /// <summary>
    /// Requires Playback to be initialized, otherwise throws InvalidOperationException. The name
    /// and descriptor methods swallow that exception into null.
    /// </summary>
    private static UITestPropertyProvider GetInnerProvider(UITestControl control)
    {
      if (!Playback.IsInitialized)
        throw new InvalidOperationException();
      return Playback.GetCorePropertyProvider(control);
    }

    /// <summary>
    /// Case-insensitive membership test against the 17 UITestControl property names added below.
    /// The set is built on the first call, and "name" and "Name" both match.
    /// </summary>
    private static bool IsUITestControlProperty(string propertyName)
    {
      if (JanusEditPropertyProvider.uiTestControlProperties == null)
      {
        JanusEditPropertyProvider.uiTestControlProperties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.BoundingRectangle, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.ClassName, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.ControlType, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.Enabled, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.Exists, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.FriendlyName, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.HasFocus, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.Instance, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.IsTopParent, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.MaxDepth, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.Name, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.NativeElement, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.QueryId, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.TechnologyName, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.TopParent, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.UITechnologyElement, null);
        JanusEditPropertyProvider.uiTestControlProperties.Add(UITestControl.PropertyNames.WindowHandle, null);
      }
      return JanusEditPropertyProvider.uiTestControlProperties.ContainsKey(propertyName);
    }
  }
}
