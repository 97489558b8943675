// Stand-in for the Janus.Windows.Ribbon types (Ribbon, tabs, groups, commands) that the ribbon
// demo uses; it is not them. Tabs and commands show as plain tool strip buttons.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Janus.Windows.Common;

namespace Janus.Windows.Ribbon
{
    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(CommandBase command)
        {
            Command = command;
        }

        public CommandBase Command { get; }
    }

    public abstract class CommandBase
    {
        bool enabled = true;
        ToolStripItem item;
        internal Ribbon Ribbon;

        public string Key { get; set; }

        public string Text { get; set; }

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                if (item != null)
                    item.Enabled = value;
            }
        }

        internal ToolStripItem GetItem(Ribbon ribbon, bool inMenu)
        {
            if (item == null)
            {
                Ribbon = ribbon;
                item = CreateItem(inMenu);
                item.Enabled = enabled;
                if (item is ToolStripSplitButton split)
                    split.ButtonClick += (s, e) => Ribbon.OnCommandClick(this);
                else
                    item.Click += (s, e) => Ribbon.OnCommandClick(this);
                UpdateItem(item);
            }
            item.Name = Key;
            item.Text = Text;
            return item;
        }

        internal void UpdateItem() { if (item != null) UpdateItem(item); }

        protected virtual ToolStripItem CreateItem(bool inMenu)
        {
            return inMenu ? new ToolStripMenuItem() : (ToolStripItem)new ToolStripButton();
        }

        protected virtual void UpdateItem(ToolStripItem item) { }

        internal virtual void OnClick() { }
    }

    public class ButtonCommand : CommandBase
    {
        bool isChecked;

        public bool CheckOnClick { get; set; }

        public bool Checked
        {
            get { return isChecked; }
            set
            {
                isChecked = value;
                UpdateItem();
            }
        }

        protected override void UpdateItem(ToolStripItem item)
        {
            if (item is ToolStripButton button)
                button.Checked = isChecked;
        }

        internal override void OnClick()
        {
            if (CheckOnClick)
                Checked = !Checked;
        }
    }

    public class DropDownCommand : ButtonCommand
    {
        public JanusCollection<CommandBase> Commands { get; } = new JanusCollection<CommandBase>();

        protected override ToolStripItem CreateItem(bool inMenu)
        {
            if (Commands.Count == 0)
                return base.CreateItem(inMenu);
            ToolStripSplitButton item = new ToolStripSplitButton();
            foreach (CommandBase command in Commands)
                item.DropDownItems.Add(command.GetItem(Ribbon, true));
            return item;
        }
    }

    public class SeparatorCommand : CommandBase
    {
        protected override ToolStripItem CreateItem(bool inMenu)
        {
            return new ToolStripSeparator();
        }
    }

    public class ContainerControlCommand : CommandBase
    {
        public Control Control { get; set; }

        protected override ToolStripItem CreateItem(bool inMenu)
        {
            return new ToolStripControlHost(Control);
        }
    }

    public class ComboBoxCommand : CommandBase
    {
        public Janus.Windows.EditControls.UIComboBox ComboBox { get; } = new Janus.Windows.EditControls.UIComboBox();

        protected override ToolStripItem CreateItem(bool inMenu)
        {
            return new ToolStripControlHost(ComboBox);
        }
    }

    public class CheckBoxCommand { }

    public class RibbonGroup
    {
        public string Text { get; set; }

        public JanusCollection<CommandBase> Commands { get; } = new JanusCollection<CommandBase>();
    }

    public class RibbonTab
    {
        internal ToolStripButton Button;
        internal ToolStrip Strip;

        public string Key { get; set; }

        public string Text { get; set; }

        public JanusCollection<RibbonGroup> Groups { get; } = new JanusCollection<RibbonGroup>();
    }

    public class RibbonContextualTab
    {
        bool active;
        internal Ribbon Ribbon;
        internal ToolStripLabel Label;

        public string Text { get; set; }

        public JanusCollection<RibbonTab> Tabs { get; } = new JanusCollection<RibbonTab>();

        public bool Active
        {
            get { return active; }
            set
            {
                active = value;
                Ribbon?.UpdateTabs();
            }
        }
    }

    public class Ribbon : Control, ISupportInitialize
    {
        readonly ToolStrip tabStrip = new ToolStrip();
        RibbonTab selectedTab;

        public event CommandEventHandler CommandClick;

        public Ribbon()
        {
            tabStrip.Dock = DockStyle.Top;
            Controls.Add(tabStrip);
        }

        public JanusCollection<RibbonTab> Tabs { get; } = new JanusCollection<RibbonTab>();

        public JanusCollection<RibbonContextualTab> ContextualTabs { get; } = new JanusCollection<RibbonContextualTab>();

        public JanusCollection<CommandBase> ApplicationMenuCommands { get; } = new JanusCollection<CommandBase>();

        public RibbonTab SelectedTab
        {
            get { return selectedTab; }
            set
            {
                selectedTab = value;
                UpdateTabs();
            }
        }

        public void BeginInit() { }

        public void EndInit()
        {
            ToolStripDropDownButton menu = new ToolStripDropDownButton("File");
            foreach (CommandBase command in ApplicationMenuCommands)
                menu.DropDownItems.Add(command.GetItem(this, true));
            tabStrip.Items.Add(menu);
            foreach (RibbonTab tab in Tabs)
                AddTab(tab);
            foreach (RibbonContextualTab contextualTab in ContextualTabs)
            {
                contextualTab.Ribbon = this;
                contextualTab.Label = new ToolStripLabel(contextualTab.Text) { ForeColor = Color.DarkOrange };
                tabStrip.Items.Add(contextualTab.Label);
                foreach (RibbonTab tab in contextualTab.Tabs)
                    AddTab(tab);
            }
            UpdateTabs();
        }

        void AddTab(RibbonTab tab)
        {
            tab.Button = new ToolStripButton(tab.Text) { Name = tab.Key };
            tab.Button.Click += (s, e) => SelectedTab = tab;
            tabStrip.Items.Add(tab.Button);
            tab.Strip = new ToolStrip { Dock = DockStyle.Top, LayoutStyle = ToolStripLayoutStyle.Flow, Visible = false };
            foreach (RibbonGroup group in tab.Groups)
            {
                if (tab.Strip.Items.Count > 0)
                    tab.Strip.Items.Add(new ToolStripSeparator());
                tab.Strip.Items.Add(new ToolStripLabel(group.Text) { ForeColor = SystemColors.GrayText });
                foreach (CommandBase command in group.Commands)
                    tab.Strip.Items.Add(command.GetItem(this, false));
            }
            Controls.Add(tab.Strip);
            tab.Strip.BringToFront();
        }

        internal void UpdateTabs()
        {
            if (tabStrip.Items.Count == 0)
                return;
            foreach (RibbonContextualTab contextualTab in ContextualTabs)
            {
                contextualTab.Label.Visible = contextualTab.Active;
                foreach (RibbonTab tab in contextualTab.Tabs)
                {
                    tab.Button.Visible = contextualTab.Active;
                    if (tab == selectedTab && !contextualTab.Active)
                        selectedTab = null;
                }
            }
            if (selectedTab == null)
                selectedTab = Tabs[0];
            foreach (ToolStripItem item in tabStrip.Items)
            {
                if (item is ToolStripButton button)
                    button.Checked = button == selectedTab.Button;
            }
            foreach (Control strip in Controls)
                strip.Visible = strip == tabStrip || strip == selectedTab.Strip;
            PerformLayout();
        }

        internal void OnCommandClick(CommandBase command)
        {
            command.OnClick();
            CommandClick?.Invoke(this, new CommandEventArgs(command));
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (selectedTab != null)
                Height = tabStrip.Height + selectedTab.Strip.Height;
        }
    }

    public class Gallery { }

    public class GalleryItem { }

    public class CommandBox { }

    public class ButtonGroup { }

    public class RibbonStatusBar { }

    public class StatusBarPanel { }
}
