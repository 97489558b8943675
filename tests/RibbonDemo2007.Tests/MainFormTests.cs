/*
 * xUnit tests drive the ribbon demo's MainForm through its tool strip items and check the single
 * RichTextBox document along with the font name and size pickers. Items are found by Name across
 * every ToolStrip nested anywhere in the form and every drop-down item beneath them. Each test
 * gets a fresh form, shown in the constructor, and Dispose closes every open form, which also
 * takes down dialogs such as the find form. The Type and Select helpers set text and selection so
 * that the form's selection handlers have seen the final selection before any assertion runs.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Janus.Windows.EditControls;
using Xunit;

namespace RibbonDemo2007.Tests
{
    public class MainFormTests : IDisposable
    {
        readonly MainForm form = new MainForm();

        public MainFormTests()
        {
            form.Show();
            Application.DoEvents();
        }

        public void Dispose()
        {
            // OpenForms is copied first because disposing a form removes it from that collection,
            // and changing it mid-enumeration would throw.
            foreach (Form open in Application.OpenForms.Cast<Form>().ToArray())
                open.Dispose();
        }

        /// <summary>
        /// Single throws if the form holds no RichTextBox or more than one.
        /// </summary>
        RichTextBox Doc => form.Controls.OfType<RichTextBox>().Single();

        UIFontPicker FontName => (UIFontPicker)((ToolStripControlHost)Item("cmdFontList")).Control;

        UIComboBox FontSize => (UIComboBox)((ToolStripControlHost)Item("cmdFontSize")).Control;

        ToolStripItem Item(string key)
        {
            // Single also enforces that the key names exactly one item across all strips and
            // drop-downs.
            return Strips(form).SelectMany(s => Items(s.Items)).Single(i => i.Name == key);
        }

        static ToolStrip[] Strips(Control parent)
        {
            // Recursive: this takes the parent's direct ToolStrips plus those of every descendant
            // control.
            return parent.Controls.OfType<ToolStrip>().Concat(parent.Controls.Cast<Control>().SelectMany(Strips)).ToArray();
        }

        static ToolStripItem[] Items(ToolStripItemCollection items)
        {
            // Depth-first, with each item listed before its drop-down items, so commands inside
            // split-button menus can be found too.
            return items.Cast<ToolStripItem>().SelectMany(i => new[] { i }.Concat(
                i is ToolStripDropDownItem d ? Items(d.DropDownItems) : new ToolStripItem[0])).ToArray();
        }

        /// <summary>
        /// The cast throws if the item is not a ToolStripButton.
        /// </summary>
        bool Checked(string key) => ((ToolStripButton)Item(key)).Checked;

        void Click(string key)
        {
            // For a split button, PerformButtonClick raises ButtonClick for the main part, which
            // is the event a plain PerformClick would not raise.
            if (Item(key) is ToolStripSplitButton split)
                split.PerformButtonClick();
            else
                Item(key).PerformClick();
        }

        // Mono raises SelectionChanged when Select sets the start, before it sets the length;
        // setting the start again raises it for the final selection, as a user's selection does.
        void Select(int start, int length)
        {
            Doc.Select(start, length);
            Doc.SelectionStart = start;
        }

        void Type(string text, int start, int length)
        {
            // Replacing Text resets the content and its formatting before the selection is set.
            Doc.Text = text;
            Select(start, length);
        }

        [Fact]
        public void StartShowsMainTabsEmptyDocumentAndFormFont()
        {
            // The four main tabs are visible, while the tbFormatTools contextual tab stays hidden
            // until a picture is inserted.
            Assert.All(new[] { "tpHome", "tpInsert", "tpReview", "tpView" }, t => Assert.True(Item(t).Visible));
            Assert.False(Item("tbFormatTools").Visible);
            Assert.Equal("", Doc.Text);
            // The picker's SelectedValue holds a FontFamily and its Text holds the family name,
            // while the size picker's value is in points.
            Assert.Equal(form.Font.FontFamily, FontName.SelectedValue);
            Assert.Equal(form.Font.FontFamily.Name, FontName.Text);
            Assert.Equal(form.Font.SizeInPoints, FontSize.SelectedValue);
        }

        [Fact]
        public void FileOpenSaveNewAndExit()
        {
            // A GUID file name keeps this test's file apart from any other in the temp folder.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".rtf");
            File.WriteAllText(path, @"{\rtf1\ansi{\fonttbl{\f0 DejaVu Sans;}}\f0\fs20 Hello world\par}");
            form.OpenDocument(path);
            // TrimEnd drops the line break that the RTF \par leaves at the end.
            Assert.Equal("Hello world", Doc.Text.TrimEnd());
            Assert.Equal(Path.GetFileName(path), form.Text);

            Doc.Text = "Saved text";
            // Save writes back to the opened path, which is checked by loading that file into a
            // separate RichTextBox.
            Click("cmdSave");
            RichTextBox saved = new RichTextBox();
            saved.LoadFile(path, RichTextBoxStreamType.RichText);
            Assert.Equal("Saved text", saved.Text.TrimEnd());

            Click("cmdNew");
            Assert.Equal("", Doc.Text);
            Assert.Equal("", form.Text);
            Click("cmdExit");
            // Exit may either dispose or just hide the form, so both outcomes pass.
            Assert.True(form.IsDisposed || !form.Visible);
            File.Delete(path);
        }

        [Fact]
        public void ClipboardCommandsFollowSelectionAndClipboard()
        {
            // An empty selection has to disable Cut and Copy.
            Type("hello world", 0, 0);
            Assert.False(Item("cmdCut").Enabled);
            Assert.False(Item("cmdCopy").Enabled);
            Select(0, 6);
            Assert.True(Item("cmdCut").Enabled);
            Click("cmdCopy");
            Assert.Equal("hello ", Clipboard.GetText());
            Click("cmdCut");
            // Cutting "hello " from "hello world" leaves "world".
            Assert.Equal("world", Doc.Text);
            Assert.True(Item("cmdPaste").Enabled);
            // The caret sits at 5, the end of "world", so the paste appends there to give
            // "worldhello ".
            Select(5, 0);
            Click("cmdPasteOptions");
            Assert.StartsWith("worldhello ", Doc.Text);
            Click("cmdClear");
            Assert.Equal("", Doc.Text);
        }

        [Fact]
        public void CharacterFormattingFollowsTogglesPickersAndCaret()
        {
            Type("hello world", 0, 5);
            foreach (var toggle in new[] { ("cmdFontBold", FontStyle.Bold), ("cmdFontItalic", FontStyle.Italic),
                ("cmdFontUnderline", FontStyle.Underline), ("cmdFontStrikeout", FontStyle.Strikeout) })
            {
                Click(toggle.Item1);
                // The mask tests only the toggled bit, and the Regular check after the second
                // click confirms that no earlier style was left on.
                Assert.Equal(toggle.Item2, Doc.SelectionFont.Style & toggle.Item2);
                Click(toggle.Item1);
                Assert.Equal(FontStyle.Regular, Doc.SelectionFont.Style);
            }
            FontName.SelectedIndex = FontName.FindStringExact("DejaVu Serif");
            Assert.Equal("DejaVu Serif", Doc.SelectionFont.FontFamily.Name);
            // The size items are floats, so IndexOf needs the float 14F to find a match.
            FontSize.SelectedIndex = FontSize.Items.IndexOf(14F);
            Assert.Equal(14F, Doc.SelectionFont.SizeInPoints);
            Click("cmdFontBold");
            Click("cmdFontStrikeout");

            // The caret at 8 is inside "world", which kept the form font, so the pickers show that
            // font and the toggles are off.
            Select(8, 0);
            Assert.Equal(form.Font.FontFamily.Name, FontName.Text);
            Assert.False(Checked("cmdFontBold"));
            Assert.False(Checked("cmdFontStrikeout"));
            // The caret at 1 is inside "hello", which carries the serif 14-point bold strikeout
            // font.
            Select(1, 0);
            Assert.Equal("DejaVu Serif", FontName.Text);
            Assert.Equal("14", FontSize.Text);
            Assert.True(Checked("cmdFontBold"));
            Assert.True(Checked("cmdFontStrikeout"));
            // The whole text spans two fonts, so both pickers go blank.
            Select(0, 11);
            Assert.Equal("", FontName.Text);
            Assert.Equal("", FontSize.Text);
        }

        [Fact]
        public void MixedSelectionGetsOneFontFromThePickersAndToggles()
        {
            // "hello" becomes bold and "world" stays regular; italic on the mixed 0–11 selection
            // must give all 11 characters one font, Bold|Italic, in the form's family and size.
            Type("hello world", 0, 5);
            Click("cmdFontBold");
            Select(0, 11);
            Click("cmdFontItalic");
            Assert.Equal(FontStyle.Bold | FontStyle.Italic, Doc.SelectionFont.Style);
            Assert.Equal(form.Font.FontFamily, Doc.SelectionFont.FontFamily);
            Assert.Equal(form.Font.SizeInPoints, Doc.SelectionFont.SizeInPoints);
        }

        [Fact]
        public void AlignmentAppliesAndKeepsOneChecked()
        {
            // Seven characters cover both paragraphs, "one" and "two".
            Type("one\ntwo", 0, 7);
            Click("cmdAlignCenter");
            Assert.Equal(HorizontalAlignment.Center, Doc.SelectionAlignment);
            Click("cmdAlignRight");
            Assert.Equal(HorizontalAlignment.Right, Doc.SelectionAlignment);
            Assert.Equal(new[] { false, false, true }, new[] { "cmdAlignLeft", "cmdAlignCenter", "cmdAlignRight" }.Select(Checked));
            // Index 5 lies in the second paragraph, showing that the alignment reached it too.
            Select(5, 0);
            Assert.Equal(HorizontalAlignment.Right, Doc.SelectionAlignment);
        }

        [Fact(Skip = "Mono's RichTextBox.SelectionBullet is a stub that always reads false")]
        public void BulletsTurnOnAndOff()
        {
            Type("one", 0, 0);
            Click("cmdBullets");
            Assert.True(Doc.SelectionBullet);
            Click("cmdBullets");
            Assert.False(Doc.SelectionBullet);
        }

        [Fact]
        public void FindSelectsNextOccurrenceAndWraps()
        {
            // "one" occurs at indexes 0 and 8.
            Type("one two one", 0, 0);
            Click("cmdFindOptions");
            FindForm find = Application.OpenForms.OfType<FindForm>().Single();
            find.Controls["txtFind"].Text = "one";
            Button next = (Button)find.Controls["btnFindNext"];
            // Three Find Next clicks select 0, then 8, then wrap back to 0.
            Assert.Equal(new[] { 0, 8, 0 }, new[] { 1, 2, 3 }.Select(_ => { next.PerformClick(); return Doc.SelectionStart; }));
            Assert.Equal(3, Doc.SelectionLength);
            find.Controls["txtFind"].Text = "three";
            next.PerformClick();
            Assert.Equal("Not found", find.Controls["lblStatus"].Text);
        }

        [Fact]
        public void InsertPictureShowsAndHidesPictureTools()
        {
            Click("tpInsert");
            Click("cmdInsertPicture");
            Assert.True(Item("tbFormatTools").Visible);
            Assert.True(Checked("tbFormatTools"));
            // A second Insert Picture hides the contextual tab again.
            Click("tpInsert");
            Click("cmdInsertPicture");
            Assert.False(Item("tbFormatTools").Visible);
        }
    }
}
