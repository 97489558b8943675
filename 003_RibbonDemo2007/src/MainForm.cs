/*
 * Main window of a ribbon-driven rich-text editor. Clicks on ribbon commands arrive in
 * ribbon1_CommandClick, which switches on each command's Key and runs clipboard, file, find,
 * alignment, bullet or font-style actions against richTextBox1. Data also flows the other way:
 * richTextBox1_SelectionChanged copies the selection's alignment, bullet state, font family, size
 * and style flags back into the ribbon's checked states and combos. The two combo handlers then
 * apply a chosen font name or size to the selection. The constructor seeds both combos before it
 * attaches their change handlers, and the FilePath property keeps the window title in step with
 * the current file.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

namespace RibbonDemo2007
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Backing field for FilePath; it is changed only through that property's setter, which
        /// also updates the window title.
        /// </summary>
        string filePath;
        bool hasChanged;
        private System.ComponentModel.IContainer components;
        private Janus.Windows.Ribbon.Ribbon ribbon1;
        private Janus.Windows.Ribbon.RibbonTab tpHome;
        private Janus.Windows.Ribbon.RibbonGroup grpClipboard;
        private Janus.Windows.Ribbon.RibbonGroup grpFont;
        private Janus.Windows.Ribbon.RibbonGroup grpParagraph;
        private Janus.Windows.Ribbon.RibbonGroup grpStyles;
        private Janus.Windows.Ribbon.RibbonGroup grpEditing;
        private Janus.Windows.Ribbon.RibbonTab tpInsert;
        private Janus.Windows.Ribbon.RibbonGroup grpPages;
        private Janus.Windows.Ribbon.RibbonGroup grpTables;
        private Janus.Windows.Ribbon.RibbonGroup grpIlustrations;
        private Janus.Windows.Ribbon.RibbonGroup grpLinks;
        private Janus.Windows.Ribbon.RibbonGroup grpHeaderFooter;
        private Janus.Windows.Ribbon.RibbonGroup grpText;
        private Janus.Windows.Ribbon.RibbonGroup grpSymbol;
        private Janus.Windows.Ribbon.DropDownCommand cmdPasteOptions;
        private Janus.Windows.Ribbon.ButtonCommand cmdCut;
        private Janus.Windows.Ribbon.ButtonCommand cmdCopy;
        private Janus.Windows.Ribbon.ButtonCommand cmdFormatpainter;
        private Janus.Windows.Ribbon.DropDownCommand cmdPaste;
        private Janus.Windows.Ribbon.DropDownCommand cmdPasteSpecial;
        private Janus.Windows.Ribbon.DropDownCommand cmdPasteHyperlink;
        private Janus.Windows.Ribbon.Gallery glQuickStyles;
        private Janus.Windows.Ribbon.DropDownCommand cmdChangeStyles;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand1;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand2;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand3;
        private Janus.Windows.Ribbon.GalleryItem gliNormal;
        private Janus.Windows.Ribbon.GalleryItem gliNoSpacing;
        private Janus.Windows.Ribbon.GalleryItem galleryItem3;
        private Janus.Windows.Ribbon.GalleryItem galleryItem4;
        private Janus.Windows.Ribbon.GalleryItem galleryItem5;
        private Janus.Windows.Ribbon.GalleryItem galleryItem6;
        private Janus.Windows.Ribbon.GalleryItem galleryItem7;
        private Janus.Windows.Ribbon.GalleryItem galleryItem8;
        private Janus.Windows.Ribbon.GalleryItem galleryItem9;
        private Janus.Windows.Ribbon.GalleryItem galleryItem10;
        private Janus.Windows.Ribbon.GalleryItem galleryItem11;
        private Janus.Windows.Ribbon.GalleryItem galleryItem12;
        private Janus.Windows.Ribbon.GalleryItem galleryItem13;
        private Janus.Windows.Ribbon.GalleryItem galleryItem14;
        private Janus.Windows.Ribbon.GalleryItem galleryItem15;
        private Janus.Windows.Ribbon.GalleryItem galleryItem16;
        private Janus.Windows.Ribbon.DropDownCommand cmdFindOptions;
        private Janus.Windows.Ribbon.DropDownCommand cmdFind;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand5;
        private Janus.Windows.Ribbon.ButtonCommand cmdReplace;
        private Janus.Windows.Ribbon.DropDownCommand cmdSelectOptions;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand6;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand7;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand8;
        private Janus.Windows.Ribbon.DropDownCommand cmdCoverPageOptions;
        private Janus.Windows.Ribbon.ButtonCommand cmdBlankPage;
        private Janus.Windows.Ribbon.ButtonCommand cmdPageBreak;
        private Janus.Windows.Ribbon.ButtonCommand cmdInsertPicture;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand2;
        private Janus.Windows.Ribbon.DropDownCommand cmdShapes;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand12;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand3;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand4;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand5;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand6;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand7;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand13;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand14;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand18;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand19;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand9;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand15;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand16;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand17;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand20;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand21;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand22;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand23;
        private Janus.Windows.Ribbon.DropDownCommand cmdNew;
        private Janus.Windows.Ribbon.DropDownCommand cmdOpen;
        private Janus.Windows.Ribbon.DropDownCommand cmdSaveAs;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand29;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand30;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand1;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand28;
        private Janus.Windows.Ribbon.DropDownCommand cmdExit;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand32;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand2;
        private Janus.Windows.Ribbon.DropDownCommand cmdClose;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand9;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand26;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand4;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand35;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand36;
        private Janus.Windows.Ribbon.Gallery glCoverPage;
        private Janus.Windows.Ribbon.GalleryItem galleryItem1;
        private Janus.Windows.Ribbon.GalleryItem galleryItem2;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand10;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand11;
        private Janus.Windows.Ribbon.GalleryItem gliAnnual;
        private Janus.Windows.Ribbon.GalleryItem gliAustere;
        private Janus.Windows.Ribbon.GalleryItem galleryItem17;
        private Janus.Windows.Ribbon.GalleryItem galleryItem18;
        private Janus.Windows.Ribbon.GalleryItem galleryItem19;
        private Janus.Windows.Ribbon.GalleryItem galleryItem20;
        private Janus.Windows.Ribbon.GalleryItem galleryItem21;
        private Janus.Windows.Ribbon.GalleryItem galleryItem22;
        private Janus.Windows.Ribbon.RibbonTab tpReview;
        private Janus.Windows.Ribbon.RibbonTab tpView;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup1;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand8;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand10;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand11;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand12;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup2;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup3;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup4;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup5;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand13;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand14;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand15;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand16;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand17;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand18;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand19;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand20;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand21;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand5;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand22;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand37;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand23;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand24;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand6;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand38;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup6;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand25;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand26;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand27;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand28;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand39;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand30;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand31;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup7;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand29;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand32;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand33;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand34;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup8;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand40;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand41;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup9;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand42;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand43;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand35;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand36;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup10;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand45;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand46;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup11;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand44;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand3;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand34;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand47;
        private Janus.Windows.Ribbon.SeparatorCommand separatorCommand7;
        private Janus.Windows.Ribbon.ButtonCommand cmdSave;
        private Janus.Windows.Ribbon.Gallery glWordArt;
        private Janus.Windows.Ribbon.GalleryItem giWordArt1;
        private Janus.Windows.Ribbon.GalleryItem giWordArt2;
        private Janus.Windows.Ribbon.GalleryItem giWordArt3;
        private Janus.Windows.Ribbon.GalleryItem giWordArt4;
        private Janus.Windows.Ribbon.GalleryItem giWordArt5;
        private Janus.Windows.Ribbon.GalleryItem giWordArt6;
        private Janus.Windows.Ribbon.GalleryItem giWordArt7;
        private Janus.Windows.Ribbon.GalleryItem giWordArt8;
        private Janus.Windows.Ribbon.GalleryItem giWordArt9;
        private Janus.Windows.Ribbon.GalleryItem giWordArt10;
        private Janus.Windows.Ribbon.GalleryItem giWordArt11;
        private Janus.Windows.Ribbon.GalleryItem giWordArt12;
        private Janus.Windows.Ribbon.GalleryItem giWordArt13;
        private Janus.Windows.Ribbon.GalleryItem giWordArt14;
        private Janus.Windows.Ribbon.GalleryItem giWordArt15;
        private Janus.Windows.Ribbon.ComboBoxCommand cmdDisplayReview;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand48;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand49;
        private Janus.Windows.Ribbon.CheckBoxCommand checkBoxCommand1;
        private Janus.Windows.Ribbon.CheckBoxCommand checkBoxCommand2;
        private Janus.Windows.Ribbon.CheckBoxCommand checkBoxCommand3;
        private Janus.Windows.Ribbon.CheckBoxCommand checkBoxCommand4;
        private Janus.Windows.Ribbon.CheckBoxCommand checkBoxCommand5;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand50;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand51;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand52;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand53;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand54;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand55;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand56;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand57;
        private Janus.Windows.Ribbon.CommandBox commandBox1;
        private Janus.Windows.Ribbon.CommandBox commandBox2;
        /// <summary>
        /// Ribbon host command for the font-name picker; cboFontName is the control the code
        /// actually reads and writes.
        /// </summary>
        private Janus.Windows.Ribbon.ContainerControlCommand cmdFontList;
        /// <summary>
        /// Its ComboBox holds sizes as boxed floats. The constructor and the selection handler
        /// store SizeInPoints there, and cboFontSize_SelectedValueChanged casts the value back to
        /// float.
        /// </summary>
        private Janus.Windows.Ribbon.ComboBoxCommand cmdFontSize;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup1;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup2;
        private Janus.Windows.Ribbon.CommandBox commandBox3;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup3;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup4;
        /// <summary>
        /// The Checked states of these style toggles are written by richTextBox1_SelectionChanged
        /// and read by ribbon1_CommandClick to decide whether a style flag is added or removed.
        /// </summary>
        private Janus.Windows.Ribbon.ButtonCommand cmdFontBold;
        private Janus.Windows.Ribbon.ButtonCommand cmdFontItalic;
        private Janus.Windows.Ribbon.DropDownCommand cmdFontUnderline;
        private Janus.Windows.Ribbon.ButtonCommand cmdFontStrikeout;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand41;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand42;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand59;
        private Janus.Windows.Ribbon.ButtonCommand cmdFontSizeIncrease;
        private Janus.Windows.Ribbon.ButtonCommand cmdFontSizeDecrease;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand43;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand60;
        private Janus.Windows.Ribbon.DropDownCommand dropDownCommand61;
        /// <summary>
        /// Contextual tab that is active only while cmdInsertPicture is checked. It is synced on
        /// load and on every click of that command.
        /// </summary>
        private Janus.Windows.Ribbon.RibbonContextualTab cTabPictureTools;
        private Janus.Windows.Ribbon.RibbonTab tbFormatTools;
        private Janus.Windows.Ribbon.RibbonGroup grpAdjust;
        private Janus.Windows.Ribbon.ButtonCommand cmdBrightness;
        private Janus.Windows.Ribbon.ButtonCommand cmdContrast;
        private Janus.Windows.Ribbon.ButtonCommand cmdRecolor;
        /// <summary>
        /// Font picker whose SelectedValue is a FontFamily; cboFontName_SelectedValueChanged casts
        /// it back to FontFamily.
        /// </summary>
        private Janus.Windows.EditControls.UIFontPicker cboFontName;
        private Janus.Windows.Ribbon.RibbonStatusBar ribbonStatusBar1;
        private Janus.Windows.Ribbon.CommandBox commandBox4;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup5;
        private Janus.Windows.Ribbon.DropDownCommand cmdBullets;
        private Janus.Windows.Ribbon.CommandBox commandBox5;
        private Janus.Windows.Ribbon.DropDownCommand cmdNumbering;
        private Janus.Windows.Ribbon.DropDownCommand cmdMultiLevel;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup6;
        private Janus.Windows.Ribbon.ButtonCommand cmdDecreaseIndent;
        private Janus.Windows.Ribbon.ButtonCommand cmdIncreaseIndent;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup7;
        private Janus.Windows.Ribbon.ButtonCommand cmdSort;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup8;
        private Janus.Windows.Ribbon.ButtonCommand cmdShowHidePI;
        private Janus.Windows.Ribbon.ButtonGroup btgAlign;
        private Janus.Windows.Ribbon.ButtonCommand cmdAlignLeft;
        private Janus.Windows.Ribbon.ButtonCommand cmdAlignCenter;
        private Janus.Windows.Ribbon.ButtonCommand cmdAlignRight;
        private Janus.Windows.Ribbon.ButtonCommand cmdJustify;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup10;
        private Janus.Windows.Ribbon.DropDownCommand cmdLineSpacing;
        private Janus.Windows.Ribbon.ButtonGroup buttonGroup11;
        private Janus.Windows.Ribbon.DropDownCommand cmdShading;
        private Janus.Windows.Ribbon.DropDownCommand cmdBottomBorder;
        private Janus.Windows.Ribbon.ButtonCommand cmdCompressPicture;
        private Janus.Windows.Ribbon.ButtonCommand cmdChangePicture;
        private Janus.Windows.Ribbon.ButtonCommand cmdResetPicture;
        private Janus.Windows.Ribbon.RibbonGroup ribbonGroup12;
        private Janus.Windows.Ribbon.Gallery glPictureStyles;
        private Janus.Windows.Ribbon.GalleryItem galleryItem38;
        private Janus.Windows.Ribbon.GalleryItem galleryItem39;
        private Janus.Windows.Ribbon.GalleryItem galleryItem40;
        private Janus.Windows.Ribbon.GalleryItem galleryItem41;
        private Janus.Windows.Ribbon.GalleryItem galleryItem42;
        private Janus.Windows.Ribbon.GalleryItem galleryItem43;
        private Janus.Windows.Ribbon.GalleryItem galleryItem44;
        private Janus.Windows.Ribbon.GalleryItem galleryItem45;
        private Janus.Windows.Ribbon.GalleryItem galleryItem46;
        private Janus.Windows.Ribbon.GalleryItem galleryItem47;
        private Janus.Windows.Ribbon.GalleryItem galleryItem48;
        private Janus.Windows.Ribbon.GalleryItem galleryItem49;
        private Janus.Windows.Ribbon.StatusBarPanel statusBarPanel1;
        private Janus.Windows.Ribbon.ButtonCommand buttonCommand1;
        private Janus.Windows.Ribbon.GalleryItem giWordArt16;
        private Janus.Windows.Ribbon.GalleryItem giWordArt17;
        private Janus.Windows.Ribbon.GalleryItem giWordArt18;
        private Janus.Windows.Ribbon.GalleryItem giWordArt19;
        private Janus.Windows.Ribbon.GalleryItem giWordArt20;
        private Janus.Windows.Ribbon.GalleryItem giWordArt21;
        private Janus.Windows.Ribbon.GalleryItem giWordArt22;
        private Janus.Windows.Ribbon.GalleryItem giWordArt23;
        private Janus.Windows.Ribbon.GalleryItem giWordArt24;
        private Janus.Windows.Ribbon.GalleryItem giWordArt25;
        private Janus.Windows.Ribbon.GalleryItem galleryItem24;
        private Janus.Windows.Ribbon.GalleryItem giWordArt27;
        private Janus.Windows.Ribbon.GalleryItem giWordArt28;
        private Janus.Windows.Ribbon.GalleryItem giWordArt29;
        private Janus.Windows.Ribbon.GalleryItem giWordArt30;
        /// <summary>
        /// Dialog shown by the cmdOpen command; the chosen FileName is passed to OpenDocument.
        /// </summary>
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private Janus.Windows.EditControls.UIGroupBox uiGroupBox1;
        /// <summary>
        /// The edited document. Every editing command and both font combos act on its current
        /// selection.
        /// </summary>
        private System.Windows.Forms.RichTextBox richTextBox1;
        private System.Windows.Forms.OpenFileDialog openFileDialog2;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private System.Windows.Forms.ImageList imlPictures;
        private System.Windows.Forms.ImageList imlBigIcons;
        private System.Windows.Forms.ImageList imlSmallIcons;
        private System.Windows.Forms.ImageList imlWordArtGallery;
        private System.Windows.Forms.ImageList imlCoverPageGallery;
        private System.Windows.Forms.ImageList imlQuickStylesGallery;

        /// <summary>
        /// Builds the designer layout, seeds the font combos from the form's own font, and only
        /// then wires the combo change handlers.
        /// </summary>
        public MainForm()
        {
            // Must run first, because every field used below is created here.
            InitializeComponent();            
            // The combos are seeded before their handlers are attached, so these two assignments
            // do not rewrite the rich text box's selection font at startup.
            cboFontName.SelectedValue = Font.FontFamily;
            cmdFontSize.ComboBox.SelectedValue = Font.SizeInPoints;
            // Handlers are attached only now. From this point on, any change to either combo's
            // SelectedValue, including those made by richTextBox1_SelectionChanged, reapplies a
            // font to the selection.
            cboFontName.SelectedValueChanged += new EventHandler(cboFontName_SelectedValueChanged);
            cmdFontSize.ComboBox.SelectedValueChanged += new EventHandler(cboFontSize_SelectedValueChanged);
        }

        /// <summary>
        /// Path of the current document. Setting it also sets the window title to just the
        /// file-name part, so "C:\docs\a.rtf" shows as "a.rtf".
        /// </summary>
        public string FilePath
        {
            get { return filePath; }
            set
            {
                // Equal values are ignored, so assigning the same path twice leaves the title
                // alone.
                if (filePath != value)
                {
                    filePath = value;
                    // Path.GetFileName keeps only the text after the last directory separator, so
                    // the title never shows the folder.
                    Text = System.IO.Path.GetFileName(filePath);
                }
            }
        }

        /// <summary>
        /// Single dispatcher for all ribbon command clicks. It branches on the clicked command's
        /// Key string, so a Key renamed in the designer must also be renamed here. A key with no
        /// matching case does nothing.
        /// </summary>
        private void ribbon1_CommandClick(object sender, Janus.Windows.Ribbon.CommandEventArgs e)
        {
            switch (e.Command.Key)
            {
                case "cmdInsertPicture":
                    // Shows the picture-tools contextual tab exactly when the insert-picture
                    // toggle is now checked, and hides it when the toggle is unchecked.
                    cTabPictureTools.Active = ((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked;
                    // A newly shown contextual tab is also selected, so its tools come into view
                    // at once. When the tab is hidden, the selected tab is left as it is.
                    if (cTabPictureTools.Active)
                        ribbon1.SelectedTab = tbFormatTools;
                    break;

                case "cmdOpen":
                    // OpenDocument runs only when the user confirms the dialog; cancelling leaves
                    // the current document untouched.
                    if (openFileDialog1.ShowDialog() == DialogResult.OK)
                        OpenDocument(openFileDialog1.FileName);
                    break;
                case "cmdSaveAs":                                        
                    // Passes null rather than the current path, so Save receives no target file
                    // for Save As.
                    Save(null);
                    break;
                case "cmdSave":
                    // Passes the current FilePath, which is null until a path has been assigned.
                    Save(FilePath);                    
                    break;
                case "cmdNew":
                    // OpenDocument is called with null for a new document, instead of a file name
                    // from the dialog.
                    OpenDocument(null);
                    break;
                case "cmdCut":
                    // Cut, Copy and Paste go through the system clipboard and work on the current
                    // selection or caret position.
                    richTextBox1.Cut();
                    break; 
                case "cmdCopy":
                    richTextBox1.Copy();
                    break;
                // Both the split-button top and its Paste entry share this key path and paste at
                // the caret.
                case "cmdPasteOptions":
                case "cmdPaste":
                    richTextBox1.Paste();
                    break;
                case "cmdClear":
                    // Clears the entire text of the box, not just the selection.
                    richTextBox1.Clear();
                    break;
                case "cmdFindOptions":
                case "cmdFind":
                    // A new non-modal find window is created on each click and given a reference
                    // to richTextBox1, so it can search the live text. Show returns at once, so
                    // several find windows can be open together.
                    FindForm form = new FindForm();
                    form.RichTextBox = richTextBox1;
                    form.Show();
                    break;
                case "cmdFontBold":
                    // SelectionFont is null when the selection spans more than one font, so the
                    // style toggle can only be merged into a single known font.
                    if (richTextBox1.SelectionFont != null)
                    {
                        
                        // Rebuilds the font from the current family, size and style, because a
                        // Font's style cannot be changed in place.
                        Font currentFont = richTextBox1.SelectionFont;
                        FontStyle newFontStyle = currentFont.Style;

                        // The command's Checked state at click time decides the direction. For
                        // example, with a Bold|Italic style (1|2 = 3), unchecking gives 3 & ~1 =
                        // 2, so Italic is kept and only Bold is dropped.
                        if (((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked)
                            newFontStyle |= FontStyle.Bold;
                        else
                            newFontStyle &= ~FontStyle.Bold;

                        // Family and size are kept exactly, and only the one style flag differs
                        // from the previous font.
                        richTextBox1.SelectionFont = new Font(
                                                                  currentFont.FontFamily,
                                                                  currentFont.Size,
                                                                  newFontStyle
                                                              );
                    }
                    else
                    {
                        // For a mixed-font selection, the whole selection is given the font that
                        // CreateFont returns, instead of toggling one flag per run.
                        richTextBox1.SelectionFont = CreateFont();
                    }

                    break;
                case "cmdFontItalic":
                    // Same pattern as bold, using the Italic flag (value 2). Other flags already
                    // on the font, such as Bold or Underline, are kept.
                    if (richTextBox1.SelectionFont != null)
                    {
                        
                        Font currentFont = richTextBox1.SelectionFont;
                        FontStyle newFontStyle = currentFont.Style;

                        if (((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked)
                            newFontStyle |= FontStyle.Italic;
                        else
                            newFontStyle &= ~FontStyle.Italic;

                        richTextBox1.SelectionFont = new Font(
                                                                  currentFont.FontFamily,
                                                                  currentFont.Size,
                                                                  newFontStyle
                                                              );
                    }
                    else
                    {
                        richTextBox1.SelectionFont = CreateFont();
                    }

                    break;
                case "cmdFontUnderline":
                    // Same pattern, using the Underline flag (value 4). Here e.Command is cast to
                    // ButtonCommand, as in the other style cases.
                    if (richTextBox1.SelectionFont != null)
                    {
                        
                        Font currentFont = richTextBox1.SelectionFont;
                        FontStyle newFontStyle = currentFont.Style;

                        if (((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked)
                            newFontStyle |= FontStyle.Underline;
                        else
                            newFontStyle &= ~FontStyle.Underline;

                        richTextBox1.SelectionFont = new Font(
                                                                  currentFont.FontFamily,
                                                                  currentFont.Size,
                                                                  newFontStyle
                                                              );
                    }
                    else
                    {
                        richTextBox1.SelectionFont = CreateFont();
                    }

                    break;
                case "cmdFontStrikeout":
                    // Same pattern, using the Strikeout flag (value 8). With Bold|Strikeout (9),
                    // unchecking gives 9 & ~8 = 1, which is Bold alone.
                    if (richTextBox1.SelectionFont != null)
                    {
                        
                        Font currentFont = richTextBox1.SelectionFont;
                        FontStyle newFontStyle = currentFont.Style;

                        if (((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked)
                            newFontStyle |= FontStyle.Strikeout;
                        else
                            newFontStyle &= ~FontStyle.Strikeout;

                        richTextBox1.SelectionFont = new Font(
                                                                  currentFont.FontFamily,
                                                                  currentFont.Size,
                                                                  newFontStyle
                                                              );
                    }
                    else
                    {
                        richTextBox1.SelectionFont = CreateFont();
                    }

                    break;
                // Sets paragraph alignment and unchecks the other two alignment buttons, so only
                // the clicked one shows as checked.
                case "cmdAlignLeft":
                    richTextBox1.SelectionAlignment = HorizontalAlignment.Left;
                    cmdAlignRight.Checked = false;
                    cmdAlignCenter.Checked = false;
                    break;
                case "cmdAlignCenter":
                    richTextBox1.SelectionAlignment = HorizontalAlignment.Center;
                    cmdAlignRight.Checked = false;
                    cmdAlignLeft.Checked = false;
                    break;
                case "cmdAlignRight":
                    richTextBox1.SelectionAlignment = HorizontalAlignment.Right;
                    cmdAlignLeft.Checked = false;
                    cmdAlignCenter.Checked = false;
                    break;
                case "cmdBullets":
                    // Bullets are turned on or off for the selected paragraphs to match the
                    // toggle's Checked state after the click.
                    richTextBox1.SelectionBullet =
                      ((Janus.Windows.Ribbon.ButtonCommand)e.Command).Checked;
                    break;
                case "cmdExit":
                    // Close raises the form's normal closing sequence instead of ending the
                    // process directly.
                    this.Close();
                    break;
            }

        }

        /// <summary>
        /// Mirrors the selection's state into the ribbon each time the caret or selection moves:
        /// paste availability, copy/cut availability, alignment, bullets, font name, size and style
        /// toggles.
        /// </summary>
        private void richTextBox1_SelectionChanged(object sender, EventArgs e)
        {
            
            // Paste is enabled only when the clipboard holds data the box can paste as text. Paste
            // Special simply follows the same result.
            cmdPaste.Enabled = richTextBox1.CanPaste(DataFormats.GetFormat(DataFormats.Text));
            cmdPasteSpecial.Enabled = cmdPaste.Enabled;

            // Copy and cut stay disabled for an empty selection, where only the caret is placed.
            cmdCopy.Enabled = richTextBox1.SelectedText.Length > 0;
            cmdCut.Enabled = richTextBox1.SelectedText.Length > 0;


            // All three alignment toggles are cleared first, so that exactly one of them is
            // rechecked below.
            cmdAlignLeft.Checked = false;
            cmdAlignCenter.Checked = false;
            cmdAlignRight.Checked = false;

            // HorizontalAlignment has only Left, Right and Center, so one of these cases always
            // matches.
            switch (richTextBox1.SelectionAlignment)
            {
                case HorizontalAlignment.Left:
                    cmdAlignLeft.Checked = true;
                    break;
                case HorizontalAlignment.Right:
                    cmdAlignRight.Checked = true;
                    break;
                case HorizontalAlignment.Center:
                    cmdAlignCenter.Checked = true;
                    break;
            }
            // Reflects whether the selected paragraphs are bulleted.
            cmdBullets.Checked = richTextBox1.SelectionBullet;

            // Cached because the size combo is a child of the ribbon command and is used in both
            // branches.
            Janus.Windows.EditControls.UIComboBox ucbFontSize = cmdFontSize.ComboBox;
            // A null SelectionFont means the selection mixes fonts, so no single name, size or
            // style can be shown.
            if (richTextBox1.SelectionFont != null)
            {
                // When this assignment or the size assignment below changes a combo's value, the
                // handlers wired in the constructor fire. They rebuild the selection font from
                // values just read from it, so the text looks the same.
                cboFontName.SelectedValue = richTextBox1.SelectionFont
                                             .FontFamily;
                ucbFontSize.SelectedValue = richTextBox1.SelectionFont.SizeInPoints;
                cmdFontBold.Checked = richTextBox1.SelectionFont.Bold;
                cmdFontItalic.Checked = richTextBox1.SelectionFont.Italic;
                cmdFontUnderline.Checked = richTextBox1.SelectionFont.Underline;
                cmdFontStrikeout.Checked = richTextBox1.SelectionFont.Strikeout;
            }
            else
            {
                // Blanking both combos' text shows that the selection has no single font. The
                // style toggles keep their previous Checked states.
                cboFontName.Text = "";
                ucbFontSize.Text = "";
            }
        }

        /// <summary>
        /// Applies the size chosen in the size combo to the selection, keeping family and style.
        /// For example, an 11-point bold selection becomes 14-point bold in the same family when 14
        /// is chosen.
        /// </summary>
        private void cboFontSize_SelectedValueChanged(object sender, EventArgs e)
        {
            // Per-run sizes cannot be changed here when the selection mixes fonts, so that case
            // falls back to CreateFont.
            if (richTextBox1.SelectionFont != null)
            {
                
                // This unbox only succeeds when the combo's value is a boxed float, which is the
                // type SizeInPoints stores. A boxed value of any other numeric type would make the
                // cast throw.
                float newSize = (float)cmdFontSize.ComboBox.SelectedValue;
                // This Font constructor measures the size in points, which matches the
                // SizeInPoints values held in the combo.
                richTextBox1.SelectionFont = new Font(richTextBox1.SelectionFont.FontFamily,
                                                      newSize,
                                                      richTextBox1.SelectionFont.Style);
            }
            else
            {
                // The mixed-font selection is replaced by the font CreateFont returns.
                richTextBox1.SelectionFont = CreateFont();
            }
        }

        /// <summary>
        /// Applies the family chosen in the font picker to the selection, keeping size and style.
        /// If the new font cannot be built, the user is told and the picker is reset.
        /// </summary>
        private void cboFontName_SelectedValueChanged(object sender, EventArgs e)
        {
            if (richTextBox1.SelectionFont != null)
            {
                // The picker's SelectedValue is a FontFamily, as seeded by the constructor and the
                // selection handler.
                FontFamily ff = (FontFamily)cboFontName.SelectedValue;
                // The Font constructor throws when the family does not offer the requested style,
                // so this call is guarded.
                try
                {
                    richTextBox1.SelectionFont = new Font(ff, richTextBox1.SelectionFont.Size,
                                                          richTextBox1.SelectionFont.Style);
                }
                catch (Exception ex)
                {
                    // Shows the exception message in a message box, and the selection keeps its
                    // old font.
                    MessageBox.Show(ex.Message);
                    // Resets the picker to the family actually in use, so the combo matches the
                    // text again.
                    cboFontName.SelectedValue = richTextBox1.SelectionFont.FontFamily;

                }
            }
            else
            {
                // For a mixed-font selection, the whole selection is given the font that
                // CreateFont returns.
                richTextBox1.SelectionFont = CreateFont();
            }
        }

        /// <summary>
        /// Runs once when the form is first shown.
        /// </summary>
        private void MainForm_Load(object sender, EventArgs e)
        {
            // Syncs the contextual tab with the insert-picture toggle's initial Checked state, so
            // the tab's visibility matches the button before any click.
            cTabPictureTools.Active = cmdInsertPicture.Checked;
        }

    }
}
