// Stands in for the Janus.Windows.UI and Janus.Windows.UI.CommandBars types; it is not them.
// Command bars are WinForms tool strips, context menus are context menu strips. A command placed
// in a bar or menu stands for the manager's command with the same Key and shares its state.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Janus.Windows.Common;

namespace Janus.Windows.UI
{
    /// <summary>
    /// Models command bars, context menus and rebars as WinForms tool strips whose items are
    /// rebuilt from UICommand objects, with each placed command reading and writing its checked and
    /// enabled state through the manager's command of the same Key. Setting Text, IsChecked,
    /// IsEnabled or the manager's ImageList re-syncs the existing items, while a Changed callback
    /// on a command collection and a change to a bar's type, style or manager rebuild the bar's
    /// items. Between BeginInit and EndInit, a manager or bar skips its rebuilds and syncs, and
    /// EndInit rebuilds. An item's Click calls PerformClick, which raises the manager's
    /// CommandClick with the matching manager command. A context menu builds new items on each Show
    /// and blocks in a DoEvents loop until it closes, and a rebar stacks its bars in rows by
    /// RowIndex.
    /// </summary>
    public enum InheritableBoolean { Default, True, False }
}

namespace Janus.Windows.UI.CommandBars
{
    public enum CommandBarType { ToolBar, Menu, MenuBar }

    public enum CommandMergeType { Default, Add, MergeItems }

    public enum CommandStyle { Default, Image, Text, ImageAndText, TextImage }

    public enum CommandType { Command, Check, Separator }

    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(UICommand command) { Command = command; }
        public UICommand Command { get; }
    }

    public class UICommandCollection : JanusCollection<UICommand>
    {
        internal UICommandCollection(object owner)
        {
            ItemAdded = command => command.Owner = owner;
        }

        public UICommand this[string key] => this.FirstOrDefault(c => c.Key == key);
    }

    public class UIEditContextMenu
    {
        private readonly HashSet<Control> controls = new HashSet<Control>();

        // Records whether the control gets the edit (cut/copy/paste) menu.
        public void SetUseJanusEditMenu(Control control, bool use)
        {
            if (use) controls.Add(control); else controls.Remove(control);
        }
    }

    public class UICommand
    {
        private string text;
        private bool isChecked, isEnabled = true;

        public UICommand(string key)
        {
            Key = key;
            Commands = new UICommandCollection(this);
            Commands.Changed = () => Manager?.RebuildBars();
        }

        public string Key { get; set; }
        public string Name { get; set; }
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public CommandStyle CommandStyle { get; set; }
        public CommandType CommandType { get; set; }
        public UICommandCollection Commands { get; }
        public int MergeOrder { get; set; }
        public CommandMergeType MergeType { get; set; }
        public string ToolTipText { get; set; }

        internal object Owner { get; set; }

        internal UICommandManager Manager
        {
            get
            {
                switch (Owner)
                {
                    case UICommandManager manager: return manager;
                    case UICommandBar bar: return bar.CommandManager;
                    case UIContextMenu menu: return menu.CommandManager;
                    case UICommand parent: return parent.Manager;
                    default: return null;
                }
            }
        }

        // The manager's command with this Key; the command itself when there is none.
        internal UICommand Master => Manager?.Commands[Key] ?? this;

        public string Text
        {
            get => text ?? (Master != this ? Master.Text : "");
            set { text = value; Manager?.SyncBars(); }
        }

        public bool IsChecked
        {
            get => Master != this ? Master.IsChecked : isChecked;
            set
            {
                if (Master != this) { Master.IsChecked = value; return; }
                isChecked = value;
                Manager?.SyncBars();
            }
        }

        public InheritableBoolean Checked
        {
            get => IsChecked ? InheritableBoolean.True : InheritableBoolean.False;
            set => IsChecked = value == InheritableBoolean.True;
        }

        public bool IsEnabled
        {
            get => Master != this ? Master.IsEnabled : isEnabled;
            set
            {
                if (Master != this) { Master.IsEnabled = value; return; }
                isEnabled = value;
                Manager?.SyncBars();
            }
        }

        internal Image DisplayImage
        {
            get
            {
                if (Image != null) return Image;
                ImageList images = Manager?.ImageList;
                if (images != null && ImageIndex >= 0 && ImageIndex < images.Images.Count) return images.Images[ImageIndex];
                return Master != this ? Master.DisplayImage : null;
            }
        }

        internal bool IsSeparator => CommandType == CommandType.Separator || Master.CommandType == CommandType.Separator;

        internal UICommandCollection Children => Master.Commands.Count > 0 ? Master.Commands : Commands;

        // Clicks the command as a user click does: an open context menu holding it closes, a
        // Check command flips its check state, then the manager raises CommandClick with its
        // command of this Key. Separators, disabled commands and sub-menu holders do nothing.
        public void PerformClick()
        {
            UICommand master = Master;
            if (IsSeparator || !master.IsEnabled || Children.Count > 0) return;
            for (object owner = Owner; owner != null; owner = (owner as UICommand)?.Owner)
                (owner as UIContextMenu)?.Close();
            if (master.CommandType == CommandType.Check) master.IsChecked = !master.IsChecked;
            Manager?.OnCommandClick(new CommandEventArgs(master));
        }
    }

    // Builds tool strip items for commands and copies the commands' state onto them.
    internal static class CommandItems
    {
        internal static ToolStripItem Create(UICommand command, bool inMenu, bool menuBar)
        {
            if (command.IsSeparator) return new ToolStripSeparator();
            ToolStripItem item;
            if (inMenu || command.Children.Count > 0)
            {
                ToolStripDropDownItem dropDown = inMenu
                    ? (ToolStripDropDownItem)new ToolStripMenuItem()
                    : new ToolStripDropDownButton { ShowDropDownArrow = !menuBar };
                foreach (UICommand child in command.Children)
                    dropDown.DropDownItems.Add(Create(child, true, menuBar));
                item = dropDown;
            }
            else item = new ToolStripButton();
            item.Tag = command;
            if (command.Children.Count == 0) item.Click += (s, e) => command.PerformClick();
            return item;
        }

        internal static void Sync(ToolStripItemCollection items, CommandStyle barStyle, bool menuBar)
        {
            foreach (ToolStripItem item in items)
            {
                if (!(item.Tag is UICommand command)) continue;
                UICommand master = command.Master;
                item.Text = command.Text;
                item.Image = command.DisplayImage;
                item.Enabled = master.IsEnabled;
                item.ToolTipText = command.ToolTipText ?? master.ToolTipText ?? command.Text.Replace("&", "");
                CommandStyle style = command.CommandStyle != CommandStyle.Default ? command.CommandStyle
                    : master.CommandStyle != CommandStyle.Default ? master.CommandStyle : barStyle;
                if (!(item is ToolStripMenuItem))
                    item.DisplayStyle = menuBar || item.Image == null || style == CommandStyle.Text ? ToolStripItemDisplayStyle.Text
                        : style == CommandStyle.Image ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.ImageAndText;
                if (item is ToolStripMenuItem menuItem) menuItem.Checked = master.IsChecked;
                if (item is ToolStripButton button) button.Checked = master.IsChecked;
                if (item is ToolStripDropDownItem dropDown) Sync(dropDown.DropDownItems, barStyle, menuBar);
            }
        }
    }

    public class UICommandManager : Component, ISupportInitialize
    {
        internal readonly List<UICommandBar> Bars = new List<UICommandBar>();
        private bool initializing;
        private ImageList imageList;

        public UICommandManager(IContainer container)
        {
            container?.Add(this);
            Commands = new UICommandCollection(this);
            Commands.Changed = RebuildBars;
            CommandBars.ItemAdded = bar => { if (bar.CommandManager == null) bar.CommandManager = this; };
            ContextMenus.ItemAdded = menu => { if (menu.CommandManager == null) menu.CommandManager = this; };
        }

        public UIRebar BottomRebar { get; set; }
        public UIRebar LeftRebar { get; set; }
        public UIRebar RightRebar { get; set; }
        public UIRebar TopRebar { get; set; }
        public JanusCollection<UICommandBar> CommandBars { get; } = new JanusCollection<UICommandBar>();
        public UICommandCollection Commands { get; }
        public ContainerControl ContainerControl { get; set; }
        public JanusCollection<UIContextMenu> ContextMenus { get; } = new JanusCollection<UIContextMenu>();
        public UIEditContextMenu EditContextMenu { get; } = new UIEditContextMenu();
        public Guid Id { get; set; }

        public ImageList ImageList
        {
            get => imageList;
            set { imageList = value; SyncBars(); }
        }

        // Raised for a click on any of the manager's commands, from bars, menus and context menus.
        public event EventHandler<CommandEventArgs> CommandClick;

        protected internal virtual void OnCommandClick(CommandEventArgs e) => CommandClick?.Invoke(this, e);

        internal void RebuildBars()
        {
            if (initializing) return;
            foreach (UICommandBar bar in Bars.ToArray()) bar.Rebuild();
        }

        internal void SyncBars()
        {
            if (initializing) return;
            foreach (UICommandBar bar in Bars.ToArray()) bar.SyncItems();
            foreach (UIContextMenu menu in ContextMenus) menu.SyncItems();
        }

        public void BeginInit() => initializing = true;

        public void EndInit()
        {
            initializing = false;
            RebuildBars();
        }
    }

    public class UICommandBar : ToolStrip, ISupportInitialize
    {
        private bool initializing;
        private UICommandManager manager;
        private CommandBarType commandBarType;
        private CommandStyle commandsStyle;

        public UICommandBar()
        {
            Dock = DockStyle.None;
            AutoSize = false;
            GripStyle = ToolStripGripStyle.Hidden;
            Commands = new UICommandCollection(this);
            Commands.Changed = Rebuild;
        }

        public UICommandCollection Commands { get; }
        public string Key { get; set; }
        public int MergeRowOrder { get; set; }
        public int RowIndex { get; set; }

        public CommandBarType CommandBarType
        {
            get => commandBarType;
            set { commandBarType = value; Rebuild(); }
        }

        public CommandStyle CommandsStyle
        {
            get => commandsStyle;
            set { commandsStyle = value; Rebuild(); }
        }

        public UICommandManager CommandManager
        {
            get => manager;
            set
            {
                manager?.Bars.Remove(this);
                manager = value;
                manager?.Bars.Add(this);
                Rebuild();
            }
        }

        private bool IsMenu => commandBarType != CommandBarType.ToolBar;

        internal void Rebuild()
        {
            if (initializing) return;
            while (Items.Count > 0) Items[0].Dispose();
            foreach (UICommand command in Commands)
                Items.Add(CommandItems.Create(command, false, IsMenu));
            SyncItems();
            Parent?.PerformLayout();
        }

        internal void SyncItems()
        {
            if (!initializing) CommandItems.Sync(Items, commandsStyle, IsMenu);
        }

        public void BeginInit() => initializing = true;

        public void EndInit()
        {
            initializing = false;
            Rebuild();
        }
    }

    public class UIContextMenu : Component, ISupportInitialize
    {
        private ContextMenuStrip strip;

        public UIContextMenu()
        {
            Commands = new UICommandCollection(this);
        }

        public UICommandManager CommandManager { get; set; }
        public UICommandCollection Commands { get; }
        public string Key { get; set; }

        // Shows the menu at the mouse pointer and returns once it has closed, after any
        // CommandClick of the chosen command has been handled.
        public void Show(Control control)
        {
            using (var menu = new ContextMenuStrip())
            {
                foreach (UICommand command in Commands)
                    menu.Items.Add(CommandItems.Create(command, true, false));
                CommandItems.Sync(menu.Items, CommandStyle.Default, false);
                strip = menu;
                // Mono leaves the mouse captured by the control whose MouseUp shows the menu, which
                // would keep the clicks from the menu's items.
                control.Capture = false;
                var loop = new MenuLoop(menu);
                Application.AddMessageFilter(loop);
                try
                {
                    menu.Show(control, control.PointToClient(Cursor.Position));
                    while (menu.Visible)
                    {
                        Application.DoEvents();
                        Thread.Sleep(10);
                    }
                    Application.DoEvents();
                }
                finally
                {
                    Application.RemoveMessageFilter(loop);
                }
                strip = null;
            }
        }

        // Mono hands the keys to an open drop-down, and closes it on a click outside, only in its main
        // message loop, not in the DoEvents loop that Show waits in; this filter does both there. A click
        // outside closes the menu as Escape does, which also ends the menu's hold on the keyboard.
        private sealed class MenuLoop : IMessageFilter
        {
            private readonly ToolStripDropDown menu;

            public MenuLoop(ToolStripDropDown menu) { this.menu = menu; }

            public bool PreFilterMessage(ref Message m)
            {
                bool key = m.Msg >= 0x100 && m.Msg <= 0x108;
                bool outside = (m.Msg == 0x201 || m.Msg == 0x204 || m.Msg == 0x207) && m.HWnd != menu.Handle;
                if (!key && !outside) return false;
                if (outside) m = Message.Create(menu.Handle, 0x100, (IntPtr)Keys.Escape, IntPtr.Zero);
                m.HWnd = menu.Handle;
                menu.PreProcessControlMessage(ref m);
                return true;
            }
        }

        // Closes the menu while Show is waiting, as Escape does.
        public void Close() => strip?.Close();

        internal void SyncItems()
        {
            if (strip != null) CommandItems.Sync(strip.Items, CommandStyle.Default, false);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class UIRebar : Panel, ISupportInitialize
    {
        public UIRebar()
        {
            CommandBars.ItemAdded = bar => { if (bar.Parent != this) Controls.Add(bar); };
        }

        public JanusCollection<UICommandBar> CommandBars { get; } = new JanusCollection<UICommandBar>();
        public UICommandManager CommandManager { get; set; }

        // Stacks the bars in rows by RowIndex; the rebar takes the height (or width) of its rows.
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            bool vertical = Dock == DockStyle.Left || Dock == DockStyle.Right;
            int offset = 0;
            foreach (var row in Controls.OfType<UICommandBar>().GroupBy(b => b.RowIndex).OrderBy(g => g.Key))
            {
                int across = 0, depth = 0;
                bool single = row.Count() == 1;
                foreach (UICommandBar bar in row)
                {
                    Size size = bar.GetPreferredSize(Size.Empty);
                    if (vertical)
                    {
                        int height = single ? ClientSize.Height : size.Height;
                        bar.SetBounds(offset, across, size.Width, height);
                        across += height;
                        depth = Math.Max(depth, size.Width);
                    }
                    else
                    {
                        int width = single ? ClientSize.Width : size.Width;
                        bar.SetBounds(across, offset, width, size.Height);
                        across += width;
                        depth = Math.Max(depth, size.Height);
                    }
                }
                offset += depth;
            }
            if (vertical && Width != offset) Width = offset;
            else if (!vertical && Dock != DockStyle.Fill && Height != offset) Height = offset;
        }

        public void BeginInit() { }
        public void EndInit() => PerformLayout();
    }
}
