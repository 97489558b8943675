/*
 * Wraps the framework's inner technology elements so that Janus grid and edit controls appear
 * under their own technology manager, while nearly every query and action is forwarded to the
 * wrapped element. The base constructor fixes the click, scroll and synchronization options and
 * resolves the parent. It re-wraps the parent through the Janus manager when that manager supports
 * the parent's window at level 200. JanusTechnologyElement replaces the inner identity with a
 * query, equality and hash built on Name, ControlTypeName and parent. The cell, editor, drop-down,
 * button and inner text box subclasses find their owning cell, editor, combo or table by walking
 * parents through the technology manager.
 */
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Accessibility;
using Microsoft.VisualStudio.TestTools.UITest.Extension;
using Microsoft.VisualStudio.TestTools.UITesting;

namespace Janus.Windows.GridEX.UITestExtension
{
  [ComVisible(true)]
  public class JanusTechnologyElementBase : UITechnologyElement
  {
    /// <summary>
    /// Parent resolved once in the constructor: either the inner manager's raw parent or its Janus
    /// wrapper.
    /// </summary>
    internal IUITechnologyElement _parent;
    /// <summary>
    /// Set from the constructor argument with an 'as' cast, so the wrapped element must derive from
    /// UITechnologyElement; any other type leaves this null.
    /// </summary>
    private UITechnologyElement innerElement;
    /// <summary>
    /// Source of TechnologyName and TechnologyManager; the constructor also casts it to
    /// IJanusTechnologyManager.
    /// </summary>
    private UITechnologyManager technologyManager;

    public override string TechnologyName
    {
      get
      {
        return this.technologyManager.TechnologyName;
      }
    }

    public override UITechnologyManager TechnologyManager
    {
      get
      {
        return this.technologyManager;
      }
    }

    /// <summary>
    /// Two wrappers are equal only when both are Janus base elements and their inner elements are
    /// equal; any other element type compares unequal.
    /// </summary>
    public override bool Equals(IUITechnologyElement element)
    {
      JanusTechnologyElementBase technologyElementBase = element as JanusTechnologyElementBase;
      if (technologyElementBase != null)
        return this.InnerElement.Equals(technologyElementBase.InnerElement);
      return false;
    }

    public override bool Equals(object obj)
    {
      // Routes through the typed overload, so null or a non-Janus object gives false.
      return this.Equals(obj as JanusTechnologyElementBase);
    }

    public override int ChildIndex
    {
      get
      {
        return this.InnerElement.ChildIndex;
      }
    }

    public override string ClassName
    {
      get
      {
        return this.InnerElement.ClassName;
      }
    }

    public override string ControlTypeName
    {
      get
      {
        return this.InnerElement.ControlTypeName;
      }
    }

    public override string FriendlyName
    {
      get
      {
        return this.InnerElement.FriendlyName;
      }
    }

    public override bool IsLeafNode
    {
      get
      {
        return this.InnerElement.IsLeafNode;
      }
    }

    public override bool IsPassword
    {
      get
      {
        return this.InnerElement.IsPassword;
      }
    }

    public override bool IsTreeSwitchingRequired
    {
      get
      {
        return this.InnerElement.IsTreeSwitchingRequired;
      }
    }

    public override string Name
    {
      get
      {
        return this.InnerElement.Name;
      }
    }

    public override object NativeElement
    {
      get
      {
        return this.InnerElement.NativeElement;
      }
    }

    public override IQueryElement QueryId
    {
      get
      {
        return this.innerElement.QueryId;
      }
    }

    public override IUITechnologyElement SwitchingElement
    {
      get
      {
        return this.InnerElement.SwitchingElement;
      }
      set
      {
        this.InnerElement.SwitchingElement = value;
      }
    }

    public override UITechnologyElement TopLevelElement
    {
      get
      {
        return this.InnerElement.TopLevelElement;
      }
      set
      {
        this.InnerElement.TopLevelElement = value;
      }
    }

    public override string Value
    {
      get
      {
        return this.InnerElement.Value;
      }
      set
      {
        this.InnerElement.Value = value;
      }
    }

    public override System.IntPtr WindowHandle
    {
      get
      {
        return this.InnerElement.WindowHandle;
      }
    }

    public override void CacheProperties()
    {
      this.InnerElement.CacheProperties();
    }

    public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
    {
      this.InnerElement.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
    }

    public override void GetBoundingRectangle(out int left, out int top, out int width, out int height)
    {
      this.InnerElement.GetBoundingRectangle(out left, out top, out width, out height);
    }

    public override void GetClickablePoint(out int pointX, out int pointY)
    {
      this.InnerElement.GetClickablePoint(out pointX, out pointY);
    }

    /// <summary>
    /// The hash follows the inner element, consistent with the inner-element equality above.
    /// </summary>
    public override int GetHashCode()
    {
      return this.InnerElement.GetHashCode();
    }

    public override object GetNativeControlType(NativeControlTypeKind nativeControlTypeKind)
    {
      return this.InnerElement.GetNativeControlType(nativeControlTypeKind);
    }

    public override object GetOption(UITechnologyElementOption technologyElementOption)
    {
      return this.InnerElement.GetOption(technologyElementOption);
    }

    public override object GetPropertyValue(string propertyName)
    {
      return this.InnerElement.GetPropertyValue(propertyName);
    }

    public override string GetQueryIdForRelatedElement(UITestElementKind relatedElement, object additionalInfo, out int maxDepth)
    {
      return this.InnerElement.GetQueryIdForRelatedElement(relatedElement, additionalInfo, out maxDepth);
    }

    public override AccessibleStates GetRequestedState(AccessibleStates requestedState)
    {
      return this.InnerElement.GetRequestedState(requestedState);
    }

    public override bool GetRightToLeftProperty(RightToLeftKind rightToLeftKind)
    {
      return this.InnerElement.GetRightToLeftProperty(rightToLeftKind);
    }

    public override int GetScrolledPercentage(ScrollDirection scrollDirection, IUITechnologyElement scrollElement)
    {
      return this.InnerElement.GetScrolledPercentage(scrollDirection, scrollElement);
    }

    /// <summary>
    /// Does not forward to the inner element and always reports false.
    /// </summary>
    public override bool InitializeProgrammaticScroll()
    {
      return false;
    }

    public override void InvokeProgrammaticAction(ProgrammaticActionOption programmaticActionOption)
    {
      this.InnerElement.InvokeProgrammaticAction(programmaticActionOption);
    }

    public override void ScrollProgrammatically(ScrollDirection scrollDirection, ScrollAmount scrollAmount)
    {
      this.InnerElement.ScrollProgrammatically(scrollDirection, scrollAmount);
    }

    public override void SetFocus()
    {
      this.InnerElement.SetFocus();
    }

    public override void SetOption(UITechnologyElementOption technologyElementOption, object optionValue)
    {
      this.InnerElement.SetOption(technologyElementOption, optionValue);
    }

    public override string ToString()
    {
      return this.InnerElement.ToString();
    }

    public override void WaitForReady()
    {
      this.InnerElement.WaitForReady();
    }

    protected JanusTechnologyElementBase(UITechnologyManager technologyManager, IUITechnologyElement innerElement)
    {
      // Assigned before the SetOption calls below, because SetOption forwards to InnerElement.
      this.innerElement = innerElement as UITechnologyElement;
      this.technologyManager = technologyManager;
      // Defaults for every wrapper: resize on click, no scrolling, no forced real click, no move
      // on click and no synchronization. Subclass constructors may set ForceRealClick again
      // afterwards.
      this.SetOption(UITechnologyElementOption.ResizeOnClick, true);
      this.SetOption(UITechnologyElementOption.ScrollOptions, ScrollOptions.None);
      this.SetOption(UITechnologyElementOption.ForceRealClick, false);
      this.SetOption(UITechnologyElementOption.MoveOnClick, false);
      this.SetOption(UITechnologyElementOption.SynchronizationOptions, UISynchronizationOptions.None);
      // The raw parent comes from the inner manager held by the Janus manager.
      this._parent = ((IJanusTechnologyManager) this.technologyManager).InnerManager.GetParent(innerElement);
      // Only a parent whose window this manager supports at level 200 is re-wrapped. A null
      // parent, or one at any other level, is kept as returned.
      if (this._parent == null || this.technologyManager.GetControlSupportLevel(this._parent.WindowHandle) != 200)
        return;
      this._parent = ((IJanusTechnologyManager) this.technologyManager).GetElement(this._parent);
    }

    internal UITechnologyElement InnerElement
    {
      get
      {
        return this.innerElement;
      }
    }
  }
	
	[ComVisible(true)]
  public class JanusTechnologyElement : JanusTechnologyElementBase
  {
    private IQueryElement _queryID;

    internal JanusTechnologyElement(UITechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
    }

    /// <summary>
    /// Built on first read and cached, so later changes to Name are not reflected. It matches an
    /// element by Name and ControlType under the manager-reported parent, searching always and
    /// among visible elements only.
    /// </summary>
    public override IQueryElement QueryId
    {
      get
      {
        if (this._queryID == null)
        {
          this._queryID = new QueryElement();
          this._queryID.SearchConfigurations = new string[2]
          {
            SearchConfiguration.AlwaysSearch,
            SearchConfiguration.VisibleOnly
          };
          this._queryID.Ancestor = this.TechnologyManager.GetParent(this);
          List<QueryCondition> queryConditionList = new List<QueryCondition>();
          queryConditionList.Add(new PropertyCondition("Name", this.Name));
          queryConditionList.Add(new PropertyCondition("ControlType", this.ControlTypeName));
          this._queryID.Condition = new AndCondition(queryConditionList.ToArray());
        }
        return this._queryID;
      }
    }

    public override bool Equals(IUITechnologyElement element)
    {
      JanusTechnologyElement technologyElement = element as JanusTechnologyElement;
      // Equality needs the same Name and ControlTypeName, as the query and the hash use, and equal
      // parents.
      if (technologyElement != null && this.Name == technologyElement.Name && this.ControlTypeName == technologyElement.ControlTypeName)
        return this.TechnologyManager.GetParent(this).Equals(technologyElement.TechnologyManager.GetParent(technologyElement));
      return false;
    }

    public override bool Equals(object obj)
    {
      return this.Equals(obj as JanusTechnologyElement);
    }

    /// <summary>
    /// XOR of the two string hashes, with a null string counting as 0. With Name null and
    /// ControlTypeName "Cell", the result is just the hash of "Cell". Elements equal by Equals
    /// share Name and ControlTypeName and therefore the hash.
    /// </summary>
    public override int GetHashCode()
    {
      int nameHash = 0;
      int controlTypeHash = 0;
      if (this.Name != null)
        nameHash = this.Name.GetHashCode();
      if (this.ControlTypeName != null)
        controlTypeHash = this.ControlTypeName.GetHashCode();
      return nameHash ^ controlTypeHash;
    }
  }
  [ComVisible(true)]
  public class CellDropDownElement : JanusTechnologyElement
  {
    internal CellDropDownElement(GridEXTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
      // Repeats the base default, so a drop-down is not clicked with a forced real click.
      this.SetOption(UITechnologyElementOption.ForceRealClick, false);
    }

    /// <summary>
    /// Walks upward from this element itself through TechnologyManager.GetParent and returns the
    /// first GridEXCellElement, or null once parents run out.
    /// </summary>
    internal GridEXCellElement CellOwner
    {
      get
      {
        for (IUITechnologyElement parent = this; parent != null; parent = this.TechnologyManager.GetParent(parent))
        {
          if (parent is GridEXCellElement)
            return parent as GridEXCellElement;
        }
        return null;
      }
    }
  }
  [ComVisible(true)]
  public class CellEditorElement : JanusTechnologyElement
  {
    internal CellEditorElement(GridEXTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
      this.SetOption(UITechnologyElementOption.ForceRealClick, false);
    }

    /// <summary>
    /// Same upward walk as CellDropDownElement.CellOwner. Before returning the cell, it copies this
    /// editor's WindowTitles into the cell's list, skipping titles already present.
    /// </summary>
    internal GridEXCellElement CellOwner
    {
      get
      {
        for (IUITechnologyElement parent = this; parent != null; parent = this.TechnologyManager.GetParent(parent))
        {
          GridEXCellElement gridExCellElement = parent as GridEXCellElement;
          if (gridExCellElement != null)
          {
            foreach (string windowTitle in this.WindowTitles)
            {
              if (!gridExCellElement.WindowTitles.Contains(windowTitle))
                gridExCellElement.WindowTitles.Add(windowTitle);
            }
            return gridExCellElement;
          }
        }
        return null;
      }
    }

    /// <summary>
    /// Climbs until it reaches the element whose parent is a GridEXCellElement, the topmost element
    /// directly under the cell. For a chain editor A, editor B, cell: the step at A sees B, not a
    /// cell; the step at B finds the cell, copies A's window titles into B and returns B. If that
    /// element is not a CellEditorElement, or is this editor, this editor is returned; with no cell
    /// above, the result is null.
    /// </summary>
    internal CellEditorElement BaseCellEditor
    {
      get
      {
        for (IUITechnologyElement parent = this; parent != null; parent = this.TechnologyManager.GetParent(parent))
        {
          // GetParent is asked twice per step: once here for the element's parent and once in the
          // loop header to advance.
          IUITechnologyElement technologyElement = this.TechnologyManager.GetParent(parent);
          GridEXCellElement gridExCellElement = technologyElement as GridEXCellElement;
          if (gridExCellElement != null)
          {
            CellEditorElement cellEditorElement = parent as CellEditorElement;
            if (cellEditorElement != null && cellEditorElement != this)
            {
              foreach (string windowTitle in this.WindowTitles)
              {
                if (!cellEditorElement.WindowTitles.Contains(windowTitle))
                  cellEditorElement.WindowTitles.Add(windowTitle);
              }
            }
            if (cellEditorElement == null)
              return this;
            return cellEditorElement;
          }
        }
        return null;
      }
    }
  }
  [ComVisible(true)]
  public class ComboDropDownElement : JanusTechnologyElementBase
  {
    /// <summary>
    /// Takes a JanusEditTechnologyManager and derives from the base wrapper, so it keeps the inner
    /// element's QueryId and equality.
    /// </summary>
    internal ComboDropDownElement(JanusEditTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
      this.SetOption(UITechnologyElementOption.ForceRealClick, false);
    }

    /// <summary>
    /// Returns the first JanusEditElement found walking up from this element, or null.
    /// </summary>
    internal JanusEditElement ParentCombo
    {
      get
      {
        for (IUITechnologyElement parent = this; parent != null; parent = this.TechnologyManager.GetParent(parent))
        {
          if (parent is JanusEditElement)
            return parent as JanusEditElement;
        }
        return null;
      }
    }
  }
  [ComVisible(true)]
  public class EditButtonElement : JanusTechnologyElement
  {
    /// <summary>
    /// Adds nothing to JanusTechnologyElement, so ForceRealClick keeps the false value set by the
    /// base constructor.
    /// </summary>
    internal EditButtonElement(GridEXTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
    }
  }
  [ComVisible(true)]
  public class EditInnerTextBoxElement : JanusTechnologyElementBase
  {
    internal EditInnerTextBoxElement(UITechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
    }

    /// <summary>
    /// Passes straight to the base implementation.
    /// </summary>
    public override object GetOption(UITechnologyElementOption technologyElementOption)
    {
      return base.GetOption(technologyElementOption);
    }

    /// <summary>
    /// Uses the parent resolved in the constructor; it is null unless that parent was re-wrapped as
    /// a JanusEditElement.
    /// </summary>
    internal JanusEditElement ParentEdit
    {
      get
      {
        return this._parent as JanusEditElement;
      }
    }
  }
  [ComVisible(true)]
  public class GridEXButtonElement : JanusTechnologyElement
  {
    internal GridEXButtonElement(GridEXTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
      // Grid buttons, like cells, are clicked with a forced real click.
      this.SetOption(UITechnologyElementOption.ForceRealClick, true);
    }

    /// <summary>
    /// When the direct parent is a GridEXCellElement, scrolling uses that cell's own
    /// EnsureVisibleByScrolling; otherwise the inner element scrolls.
    /// </summary>
    public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
    {
      GridEXCellElement gridExCellElement = this.TechnologyManager.GetParent(this) as GridEXCellElement;
      if (gridExCellElement != null)
        gridExCellElement.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
      else
        base.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
    }
  }
  [ComVisible(true)]
  public class GridEXCellElement : JanusTechnologyElement
  {
    internal GridEXCellElement(GridEXTechnologyManager technologyManager, IUITechnologyElement innerElement)
      : base(technologyManager, innerElement)
    {
      this.SetOption(UITechnologyElementOption.ForceRealClick, true);
    }

    public override void EnsureVisibleByScrolling(int pointX, int pointY, ref int outpointX, ref int outpointY)
    {
      // NativeElement is cast directly to object[], so it must be an array here; only its first
      // entry is used.
      IAccessible acc = ((object[]) this.NativeElement)[0] as IAccessible;
      if (acc != null)
      {
        // Selecting the accessible object replaces scrolling, and the requested point is ignored.
        // The output becomes the cell's top-left corner: a cell at (120, 45, 80, 20) yields
        // outpointX 120 and outpointY 45.
        acc.accSelect(0, System.Reflection.Missing.Value);
        // Placeholders only; GetBoundingRectangle overwrites all four.
        int left = -1;
        int top = -1;
        int width = -1;
        int height = -1;
        this.GetBoundingRectangle(out left, out top, out width, out height);
        outpointX = left;
        outpointY = top;
      }
      else
        base.EnsureVisibleByScrolling(pointX, pointY, ref outpointX, ref outpointY);
    }

    /// <summary>
    /// Pass-through to the inherited behaviour, as are the overrides below up to FriendlyName.
    /// </summary>
    public override void GetBoundingRectangle(out int left, out int top, out int width, out int height)
    {
      base.GetBoundingRectangle(out left, out top, out width, out height);
    }

    public override void GetClickablePoint(out int pointX, out int pointY)
    {
      base.GetClickablePoint(out pointX, out pointY);
    }

    public override object GetOption(UITechnologyElementOption technologyElementOption)
    {
      return base.GetOption(technologyElementOption);
    }

    public override object GetPropertyValue(string propertyName)
    {
      return base.GetPropertyValue(propertyName);
    }

    public override AccessibleStates GetRequestedState(AccessibleStates requestedState)
    {
      return base.GetRequestedState(requestedState);
    }

    /// <summary>
    /// Uses Name instead of the inner element's FriendlyName.
    /// </summary>
    public override string FriendlyName
    {
      get
      {
        return this.Name;
      }
    }

    /// <summary>
    /// Walks up from this cell and returns the first Table-type element whose name is null or does
    /// not begin with "child table" in any case. For cell, "Child Table 1", "Orders", the child
    /// table is skipped and "Orders" is returned. A qualifying table that is not a
    /// GridEXTableElement gives null. The walk also stops with null when parents run out or an
    /// element lies in a different window.
    /// </summary>
    internal GridEXTableElement TableOwner
    {
      get
      {
        IUITechnologyElement parent = this;
        while (parent != null)
        {
          if (string.CompareOrdinal(parent.ControlTypeName, ControlType.Table.Name) == 0)
          {
            string name = parent.Name;
            // ToLower makes the prefix test case-insensitive, so "Child Table" and "CHILD TABLE"
            // are both skipped.
            if (name == null || !name.ToLower().StartsWith("child table"))
              return parent as GridEXTableElement;
          }
          parent = this.TechnologyManager.GetParent(parent);
          // Limiting the walk to the cell's own window keeps tables in other windows out of the
          // result.
          if (parent == null || parent.WindowHandle != this.WindowHandle)
            break;
        }
        return null;
      }
    }
  }
}
