using System;
using System.Drawing;
using System.Windows.Forms;

namespace RibbonDemo2007
{
    public partial class MainForm
    {
        /// <summary>
        /// Writes the document as RTF to path. A null path asks for one first, and cancelling
        /// the dialog saves nothing.
        /// </summary>
        public void Save(string path)
        {
            if (path == null)
            {
                if (saveFileDialog1.ShowDialog() != DialogResult.OK)
                    return;
                path = saveFileDialog1.FileName;
            }
            richTextBox1.SaveFile(path, RichTextBoxStreamType.RichText);
            FilePath = path;
        }

        /// <summary>
        /// Loads the RTF file at path, or starts an empty document when path is null.
        /// </summary>
        public void OpenDocument(string path)
        {
            if (path == null)
                richTextBox1.Clear();
            else
                richTextBox1.LoadFile(path, RichTextBoxStreamType.RichText);
            FilePath = path;
        }

        /// <summary>
        /// Builds the font the ribbon shows: family and size from the pickers, style from the
        /// bold, italic, underline and strikeout buttons.
        /// </summary>
        private Font CreateFont()
        {
            FontStyle style = FontStyle.Regular;
            if (cmdFontBold.Checked)
                style |= FontStyle.Bold;
            if (cmdFontItalic.Checked)
                style |= FontStyle.Italic;
            if (cmdFontUnderline.Checked)
                style |= FontStyle.Underline;
            if (cmdFontStrikeout.Checked)
                style |= FontStyle.Strikeout;
            return new Font((FontFamily)cboFontName.SelectedValue,
                            (float)cmdFontSize.ComboBox.SelectedValue, style);
        }

        // Mono's RichTextBox keeps a copy of the selection length that the mouse and the keyboard
        // leave stale, and its SelectionFont reads that copy: a bare caret sets it back to zero, and
        // a selection is set again (and the ribbon brought in line) once the mouse button or the
        // Shift key is released.
        private void richTextBox1_CaretMoved(object sender, EventArgs e)
        {
            if (richTextBox1.SelectionLength == 0)
                richTextBox1.SelectionLength = 0;
        }

        private void richTextBox1_SelectionMade(object sender, EventArgs e)
        {
            if (richTextBox1.SelectionLength == 0 || (Control.ModifierKeys & Keys.Shift) != 0)
                return;
            richTextBox1.Select(richTextBox1.SelectionStart, richTextBox1.SelectedText.Length);
            richTextBox1_SelectionChanged(sender, e);
        }
    }
}
