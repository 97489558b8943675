// Stand-in for the Janus edit controls EditBox (Janus.Windows.GridEX.EditControls) and the drop-down
// and accessibility tree of UIComboBox (Janus.Windows.EditControls); it is not them. An edit box is a
// window holding its edit part (Text), which holds the inner text box, and its button; a combo is a
// window holding its combo part, whose default action opens its drop-down list (DropDownList).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using R = System.Windows.Forms.AccessibleRole;

namespace Janus.Windows.GridEX.EditControls
{
    public class EditBox : Control
    {
        private readonly TextBox textBox;
        private readonly AccessibleObject editPart, buttonPart;

        public EditBox()
        {
            textBox = new InnerTextBox(this) { BorderStyle = System.Windows.Forms.BorderStyle.None };
            Controls.Add(textBox);
            editPart = new Part(this, R.Text);
            buttonPart = new Part(this, R.PushButton);
            SetStyle(ControlStyles.ResizeRedraw, true);
        }

        public override string Text { get => textBox.Text; set => textBox.Text = value; }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            textBox.SetBounds(2, 2, Math.Max(0, Width - 22), Height - 4);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken);
            // The button is only painted, always in its normal state, and a click on it raises
            // nothing, whereas the Janus EditBox raises ButtonClick when its button is pressed.
            ControlPaint.DrawButton(e.Graphics, new Rectangle(Width - 19, 1, 18, Height - 2), ButtonState.Normal);
        }

        protected override AccessibleObject CreateAccessibilityInstance() => new BoxAccessible(this);

        private sealed class BoxAccessible : ControlAccessibleObject
        {
            private readonly EditBox box;
            public BoxAccessible(EditBox box) : base(box) { this.box = box; }
            public override R Role => R.Window;
            public override int GetChildCount() => 2;
            public override AccessibleObject GetChild(int index) => index == 0 ? box.editPart : index == 1 ? box.buttonPart : null;
        }

        private sealed class Part : AccessibleObject
        {
            private readonly EditBox box;
            private readonly R role;
            public Part(EditBox box, R role) { this.box = box; this.role = role; }
            public override R Role => role;
            public override string Name => role == R.Text ? box.Name : "Button";
            public override string Value { get => role == R.Text ? box.Text : null; set { if (role == R.Text) box.Text = value; } }
            public override AccessibleObject Parent => box.AccessibilityObject;
            public override int GetChildCount() => role == R.Text ? 1 : 0;
            public override AccessibleObject GetChild(int index) => role == R.Text && index == 0 ? box.textBox.AccessibilityObject : null;
        }

        // The text box inside the edit box; its accessible parent is the edit part.
        private sealed class InnerTextBox : TextBox
        {
            private readonly EditBox box;
            public InnerTextBox(EditBox box) { this.box = box; }
            protected override AccessibleObject CreateAccessibilityInstance() => new InnerAccessible(this);

            private sealed class InnerAccessible : ControlAccessibleObject
            {
                private readonly InnerTextBox textBox;
                public InnerAccessible(InnerTextBox textBox) : base(textBox) { this.textBox = textBox; }
                public override R Role => R.Text;
                public override string Value { get => textBox.Text; set => textBox.Text = value; }
                public override AccessibleObject Parent => textBox.box.editPart;
            }
        }
    }
}

namespace Janus.Windows.EditControls
{
    public partial class UIComboBox
    {
        private AccessibleObject comboPart;
        private DropDownList dropDownList;

        internal AccessibleObject ComboPart => comboPart ?? (comboPart = new ComboPartAccessible(this));

        protected override AccessibleObject CreateAccessibilityInstance() => new ComboAccessible(this);

        private sealed class ComboAccessible : ControlAccessibleObject
        {
            private readonly UIComboBox combo;
            public ComboAccessible(UIComboBox combo) : base(combo) { this.combo = combo; }
            public override R Role => R.Window;
            public override int GetChildCount() => 1;
            public override AccessibleObject GetChild(int index) => index == 0 ? combo.ComboPart : null;
        }

        // The combo's value is its text; setting it selects the item with that text.
        private sealed class ComboPartAccessible : AccessibleObject
        {
            private readonly UIComboBox combo;
            public ComboPartAccessible(UIComboBox combo) { this.combo = combo; }
            public override R Role => R.ComboBox;
            public override string Name => combo.Name;
            public override AccessibleObject Parent => combo.AccessibilityObject;
            public override void DoDefaultAction() =>
                (combo.dropDownList ?? (combo.dropDownList = new DropDownList(() => combo.ComboPart, t => combo.SelectedIndex = combo.FindStringExact(t))))
                    .Open(combo.FindForm(), combo.RectangleToScreen(combo.ClientRectangle), combo.Items.Cast<object>().Select(combo.GetItemText), combo.Text);

            public override string Value
            {
                get => combo.Text;
                set
                {
                    int i = combo.FindStringExact(value);
                    if (i >= 0) combo.SelectedIndex = i;
                    else combo.Text = value;
                }
            }
        }
    }

}

namespace Janus.Windows
{
    // The list a Janus control drops down on a window: a List whose accessible parent is the part
    // that opened it; choosing an item hands its text back and closes the list.
    public class DropDownList : ListBox
    {
        private readonly Func<AccessibleObject> owner;
        private readonly Action<string> choose;

        internal DropDownList(Func<AccessibleObject> owner, Action<string> choose) { this.owner = owner; this.choose = choose; Visible = false; }

        // Shows the texts under the anchor (screen coordinates) on the host, with the focus.
        internal void Open(Control host, Rectangle anchor, IEnumerable<string> texts, string selected)
        {
            // The list is a child of the host form, so it is clipped to that form, and it hides
            // only when an item is chosen, whereas a Janus drop-down opens as its own pop-up
            // window and closes on Escape or when it loses the focus.
            if (Parent != host) host.Controls.Add(this);
            Items.Clear();
            Items.AddRange(texts.ToArray());
            var r = host.RectangleToClient(anchor);
            SetBounds(r.Left, r.Bottom, r.Width, Math.Min(8, Items.Count + 1) * ItemHeight);
            SelectedIndex = Items.IndexOf(selected);
            Visible = true;
            BringToFront();
            Focus();
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (!Visible || SelectedIndex < 0) return;
            Visible = false;
            choose((string)SelectedItem);
        }

        protected override AccessibleObject CreateAccessibilityInstance() => new ListAccessible(this);

        private sealed class ListAccessible : ControlAccessibleObject
        {
            private readonly DropDownList list;
            public ListAccessible(DropDownList list) : base(list) { this.list = list; }
            public override R Role => R.List;
            public override string Value => list.SelectedItem as string;
            public override AccessibleObject Parent => list.owner();
        }
    }
}
