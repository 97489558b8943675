namespace Janus.Windows.GridEX.UITestExtension
{
    using Microsoft.VisualStudio.TestTools.UITesting;
    using Microsoft.VisualStudio.TestTools.UITesting.WinControls;
    using System.CodeDom.Compiler;
    using Keyboard = Microsoft.VisualStudio.TestTools.UITesting.Keyboard;
    using Mouse = Microsoft.VisualStudio.TestTools.UITesting.Mouse;
    using MouseButtons = System.Windows.Forms.MouseButtons;

    public class WinGridEX : WinWindow
    {
        public WinGridEX() : this(null)
        {
        }

        public WinGridEX(UITestControl container) : base(container)
        {
        }





        public override string FriendlyName
        {
            get
            {
                return base.FriendlyName;
            }
        }




        #region public abstract class PropertyNames : WinWindow.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinWindow.PropertyNames
        {
            protected PropertyNames()
            {
            }

        }
        #endregion
    }





    #region public class WinGridEXCell : WinCell
    public class WinGridEXCell : WinCell
    {

        #region public WinGridEXCell()
        public WinGridEXCell() : this(null)
        {
        }
        #endregion
        #region public WinGridEXCell(UITestControl container) : base(container)
        public WinGridEXCell(UITestControl container) : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.GridEXTechnologyName;
        }
        #endregion


        #region public abstract class PropertyNames : WinCell.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinCell.PropertyNames
        {
            protected PropertyNames()
            {
            }


        }
        #endregion
    }
    #endregion



    #region public class WinGridEXColumnHeader : WinColumnHeader
    public class WinGridEXColumnHeader : WinColumnHeader
    {

        #region public WinGridEXColumnHeader()
        public WinGridEXColumnHeader() : this(null)
        {
        }
        #endregion
        #region public WinGridEXColumnHeader(UITestControl container) : base(container)
        public WinGridEXColumnHeader(UITestControl container) : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.GridEXTechnologyName;
        }
        #endregion


        #region public abstract class PropertyNames : WinControl.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinControl.PropertyNames
        {
            protected PropertyNames()
            {
            }


        }
        #endregion
    }
    #endregion


    #region public class WinGridEXRow : WinRow
    public class WinGridEXRow : WinRow
    {

        #region public WinGridEXRow()
        public WinGridEXRow() : this(null)
        {
        }
        #endregion
        #region public WinGridEXRow(UITestControl container) : base(container)
        public WinGridEXRow(UITestControl container) : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.GridEXTechnologyName;
        }
        #endregion


        #region public abstract class PropertyNames : WinRow.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinRow.PropertyNames
        {
            protected PropertyNames()
            {
            }


        }
        #endregion
    }
    #endregion

    #region public class WinGridEXTable : WinTable
    public class WinGridEXTable : WinTable
    {

        #region public WinGridEXTable()
        public WinGridEXTable() : this(null)
        {
        }
        #endregion
        #region public WinGridEXTable(UITestControl container) : base(container)
        public WinGridEXTable(UITestControl container) : base(container)
        {
        }

        public override UITestControl VerticalScrollBar
        {
            get
            {
               return  base.VerticalScrollBar;
            }
        }
        #endregion


        #region public abstract class PropertyNames : WinTable.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinTable.PropertyNames
        {
            protected PropertyNames()
            {
            }


        }
        #endregion
    }
    #endregion



    public class WinJanusComboBox : WinControl
    {
        public WinJanusComboBox() : this(null)
        {
        }

        public WinJanusComboBox(UITestControl container) : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.EditControlsTechnologyName;
        }

        public virtual string Value
        {
            get
            {
                return string.Concat(this.GetProperty(PropertyNames.Value));
            }
            set
            {
                this.SetProperty(PropertyNames.Value, value);
            }
        }

        #region public abstract class PropertyNames : WinControl.PropertyNames
        public abstract class PropertyNames : WinControl.PropertyNames
        {
            public static readonly string Value = "Value";

            #region PropertyNames()
            /// <summary>
            /// Initializes a new instance of the PropertyNames class.
            /// </summary>
            protected PropertyNames()
            {
            }
            #endregion

        }
        #endregion
    }

    #region public class WinJanusEdit : WinEdit { public WinJanusEdit() : this(null) { }
    public class WinJanusEdit : WinEdit
    {
        #region public WinJanusEdit() : this(null) { }
        public WinJanusEdit() : this(null)
        {
        }
        #endregion
        #region public WinJanusEdit(UITestControl container) : base(container) { }
        public WinJanusEdit(UITestControl container) : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.EditControlsTechnologyName;


            
        }
        #endregion

        #region public override string FriendlyName { get { return base.FriendlyName; } }
        public override string FriendlyName
        {
            get
            {
                return base.FriendlyName;
            }
        }
        #endregion


        #region public abstract class PropertyNames : WinEdit.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinEdit.PropertyNames
        {
            protected PropertyNames()
            {
            }

        }
        #endregion
    }
    #endregion


    public class WinJanusInnerEdit : WinEdit
    {
        #region public WinJanusInnerEdit() : this(null) { }
        public WinJanusInnerEdit() : this(null)
        {
        }
        #endregion
        #region public WinJanusInnerEdit(UITestControl container) : base(container) { }
        public WinJanusInnerEdit(UITestControl container)
            : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.EditControlsTechnologyName;
        }
        #endregion

        #region public abstract class PropertyNames : WinEdit.PropertyNames { protected PropertyNames() { }
        public abstract class PropertyNames : WinEdit.PropertyNames
        {
            protected PropertyNames()
            {
            }

        }
        #endregion
    }


    #region public class WinJanusEditButton : WinButton { public WinJanusEditButton() : this(null) { }
    public class WinJanusEditButton : WinButton
    {
        #region public WinJanusEditButton() : this(null) { }
        public WinJanusEditButton() : this(null)
        {
        }
        #endregion
        #region public WinJanusEditButton(UITestControl container) : base(container) { }
        public WinJanusEditButton(UITestControl container)
            : base(container)
        {
            this.TechnologyName = Janus.Windows.GridEX.UITestExtension.Utilities.EditControlsTechnologyName;
        }
        #endregion

        #region public override string FriendlyName { get { return base.FriendlyName; } }
        public override string FriendlyName
        {
            get
            {
                return base.FriendlyName;
            }
        }
        #endregion


        #region public abstract class PropertyNames : WinButton.PropertyNames
        public abstract class PropertyNames : WinButton.PropertyNames
        {
            protected PropertyNames()
            {
            }

        }
        #endregion

    }
    #endregion




}
