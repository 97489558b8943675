// Stand-in for the Janus.Windows.EditControls types UIComboBox, UIFontPicker and UIGroupBox;
// it is not them. The pickers are plain combo boxes that keep their own selected value.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Janus.Windows.EditControls
{
    public partial class UIComboBox : ComboBox
    {
        object selectedValue;
        bool showing;

        public new event EventHandler SelectedValueChanged;

        public new object SelectedValue
        {
            get { return selectedValue; }
            set
            {
                bool changed = !Equals(selectedValue, value);
                selectedValue = value;
                showing = true;
                SelectedIndex = Items.IndexOf(value);
                if (SelectedIndex < 0)
                    Text = GetItemText(value);
                showing = false;
                if (changed)
                    SelectedValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (showing || SelectedIndex < 0)
                return;
            selectedValue = SelectedItem;
            SelectedValueChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    public class UIFontPicker : UIComboBox
    {
        public UIFontPicker()
        {
            DisplayMember = "Name";
            Items.AddRange(FontFamily.Families.GroupBy(f => f.Name).Select(g => g.First()).OrderBy(f => f.Name).ToArray());
        }
    }

    /// <summary>
    /// The empty body leaves a plain GroupBox, without the visual styles the Janus group box draws
    /// with.
    /// </summary>
    public class UIGroupBox : GroupBox { }
}
