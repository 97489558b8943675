/*
 * A modeless find window. Each Find Next searches the assigned RichTextBox for the typed text,
 * starting just past the current selection and wrapping to the start once. It selects the hit, or
 * reports Not found.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RibbonDemo2007
{
    /// <summary>
    /// Modeless find window: each Find Next selects the next occurrence of the typed text in
    /// RichTextBox, starting after the current selection and wrapping to the start.
    /// </summary>
    public class FindForm : Form
    {
        private TextBox txtFind;
        private Button btnFindNext;
        private Label lblStatus;

        /// <summary>
        /// AcceptButton makes Enter in the text box act as Find Next.
        /// </summary>
        public FindForm()
        {
            txtFind = new TextBox();
            btnFindNext = new Button();
            lblStatus = new Label();
            txtFind.Location = new Point(12, 12);
            txtFind.Name = "txtFind";
            txtFind.Size = new Size(200, 20);
            btnFindNext.Location = new Point(220, 10);
            btnFindNext.Name = "btnFindNext";
            btnFindNext.Size = new Size(80, 23);
            btnFindNext.Text = "Find Next";
            btnFindNext.Click += new EventHandler(btnFindNext_Click);
            lblStatus.Location = new Point(12, 40);
            lblStatus.Name = "lblStatus";
            lblStatus.Size = new Size(200, 20);
            AcceptButton = btnFindNext;
            ClientSize = new Size(312, 64);
            Controls.Add(txtFind);
            Controls.Add(btnFindNext);
            Controls.Add(lblStatus);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Find";
        }

        /// <summary>
        /// Must be assigned before the first Find Next, since the click handler reads it without a
        /// null check.
        /// </summary>
        public RichTextBox RichTextBox { get; set; }

        private void btnFindNext_Click(object sender, EventArgs e)
        {
            if (txtFind.Text.Length == 0)
                return;
            // Searching after the selection keeps repeated clicks moving on: a 3-character match
            // selected at 10 makes the next search start at 13.
            int start = RichTextBox.SelectionStart + RichTextBox.SelectionLength;
            int index = -1;
            // When the selection ends at the end of the text, the forward search is skipped and
            // only the wrapped search runs.
            if (start < RichTextBox.TextLength)
                index = RichTextBox.Find(txtFind.Text, start, RichTextBoxFinds.None);
            // Not found after the selection: search again from the start.
            if (index < 0)
                index = RichTextBox.Find(txtFind.Text, 0, RichTextBoxFinds.None);
            if (index >= 0)
                RichTextBox.Select(index, txtFind.Text.Length);
            // A hit clears any earlier Not found message.
            lblStatus.Text = index < 0 ? "Not found" : "";
        }
    }
}
