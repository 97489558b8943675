// Stands in for the Janus.Windows.ExplorerBar types; it is not them.
// Groups show as panels with a caption; items show as flat buttons that raise ItemClick.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Janus.Windows.Common;

namespace Janus.Windows.ExplorerBar
{
    public enum BorderStyle { None, FixedSingle, Fixed3D }

    public enum VisualStyle { Standard, Office2003, Office2007, VS2005 }

    public class ItemEventArgs : EventArgs
    {
        public ItemEventArgs(ExplorerBarItem item) { Item = item; }
        public ExplorerBarItem Item { get; }
    }

    public class ExplorerBarItem
    {
        public string Key { get; set; } = "";
        public string Text { get; set; } = "";
        public int ImageIndex { get; set; } = -1;
        public ExplorerBarGroup Group { get; internal set; }

        // Clicks the item as a user click does: the bar raises ItemClick with this item.
        public void PerformClick() => Group?.ExplorerBar?.OnItemClick(new ItemEventArgs(this));
    }

    public class ExplorerBarGroup
    {
        public ExplorerBarGroup()
        {
            Items.ItemAdded = item => item.Group = this;
            Items.Changed = () => ExplorerBar?.BuildGroups();
        }

        /// <summary>
        /// Expandable is stored but never read, so each group here always shows all its items,
        /// whereas an expandable group in the Janus explorer bar can be collapsed from its header.
        /// </summary>
        public bool Expandable { get; set; } = true;
        public JanusCollection<ExplorerBarItem> Items { get; } = new JanusCollection<ExplorerBarItem>();
        public string Key { get; set; } = "";
        public string Text { get; set; } = "";
        public ExplorerBar ExplorerBar { get; internal set; }
    }

    public class ExplorerBarWatermarkImage
    {
        public int Alpha { get; set; } = 255;
        public Image Image { get; set; }
        public Size Size { get; set; }
    }

    public class ExplorerBar : Panel, ISupportInitialize
    {
        private bool initializing;
        private BorderStyle borderStyle = BorderStyle.Fixed3D;

        public ExplorerBar()
        {
            AutoScroll = true;
            BackColor = SystemColors.Window;
            Groups.ItemAdded = g => g.ExplorerBar = this;
            Groups.Changed = BuildGroups;
            base.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
        }

        public new BorderStyle BorderStyle
        {
            get => borderStyle;
            set
            {
                borderStyle = value;
                base.BorderStyle = (System.Windows.Forms.BorderStyle)Enum.Parse(typeof(System.Windows.Forms.BorderStyle), value.ToString());
            }
        }

        public int Columns { get; set; } = 1;
        public JanusCollection<ExplorerBarGroup> Groups { get; } = new JanusCollection<ExplorerBarGroup>();
        public ImageList ImageList { get; set; }
        /// <summary>
        /// VisualStyle is stored but never read, so every style draws the same panels and flat
        /// buttons, unlike the Janus bar, which changes its look with the style.
        /// </summary>
        public VisualStyle VisualStyle { get; set; }
        public ExplorerBarWatermarkImage WatermarkImage { get; } = new ExplorerBarWatermarkImage();

        public event EventHandler<ItemEventArgs> ItemClick;

        protected internal virtual void OnItemClick(ItemEventArgs e) => ItemClick?.Invoke(this, e);

        public void BeginInit() => initializing = true;

        public void EndInit()
        {
            initializing = false;
            BuildGroups();
        }

        internal void BuildGroups()
        {
            if (initializing) return;
            SuspendLayout();
            while (Controls.Count > 0) Controls[0].Dispose();
            foreach (ExplorerBarGroup group in Groups)
            {
                var box = new Panel { BackColor = SystemColors.Control, Tag = group };
                box.Controls.Add(new Label
                {
                    Text = group.Text, Dock = DockStyle.Top, Height = 22, TextAlign = ContentAlignment.MiddleLeft,
                    Font = new Font(Font, FontStyle.Bold), BackColor = SystemColors.ActiveCaption, ForeColor = SystemColors.ActiveCaptionText
                });
                int y = 26;
                foreach (ExplorerBarItem item in group.Items)
                {
                    var button = new Button
                    {
                        Text = item.Text, Tag = item, Location = new Point(6, y), Height = 24, FlatStyle = FlatStyle.Flat,
                        TextAlign = ContentAlignment.MiddleLeft, ImageAlign = ContentAlignment.MiddleLeft,
                        TextImageRelation = TextImageRelation.ImageBeforeText, ForeColor = Color.Navy, Cursor = Cursors.Hand
                    };
                    button.FlatAppearance.BorderSize = 0;
                    if (ImageList != null && item.ImageIndex >= 0 && item.ImageIndex < ImageList.Images.Count)
                        button.Image = ImageList.Images[item.ImageIndex];
                    button.Click += (s, e) => item.PerformClick();
                    box.Controls.Add(button);
                    y += 26;
                }
                box.Height = y + 4;
                Controls.Add(box);
            }
            ResumeLayout(true);
        }

        // Lays the groups out in Columns columns, each group under the previous one of its column.
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int columns = Math.Max(1, Columns), gap = 8;
            int width = Math.Max(40, (ClientSize.Width - gap * (columns + 1)) / columns);
            var tops = new int[columns];
            for (int i = 0; i < Controls.Count; i++)
            {
                Control box = Controls[i];
                int column = i % columns;
                if (tops[column] == 0) tops[column] = gap;
                box.SetBounds(gap + column * (width + gap) + AutoScrollPosition.X, tops[column] + AutoScrollPosition.Y, width, box.Height);
                foreach (Control child in box.Controls)
                    if (child is Button) child.Width = width - 12;
                tops[column] += box.Height + gap;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Image image = WatermarkImage.Image;
            if (image == null) return;
            Size size = WatermarkImage.Size.IsEmpty ? image.Size : WatermarkImage.Size;
            var target = new Rectangle(ClientSize.Width - size.Width, ClientSize.Height - size.Height, size.Width, size.Height);
            using (var attributes = new ImageAttributes())
            {
                attributes.SetColorMatrix(new ColorMatrix { Matrix33 = WatermarkImage.Alpha / 255f });
                e.Graphics.DrawImage(image, target, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
            }
        }
    }
}
