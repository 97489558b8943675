namespace RibbonDemo2007
{
    partial class MainForm
    {
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ribbon1 = new Janus.Windows.Ribbon.Ribbon();
            this.tpHome = new Janus.Windows.Ribbon.RibbonTab();
            this.tpInsert = new Janus.Windows.Ribbon.RibbonTab();
            this.tpReview = new Janus.Windows.Ribbon.RibbonTab();
            this.tpView = new Janus.Windows.Ribbon.RibbonTab();
            this.cTabPictureTools = new Janus.Windows.Ribbon.RibbonContextualTab();
            this.tbFormatTools = new Janus.Windows.Ribbon.RibbonTab();
            this.grpClipboard = new Janus.Windows.Ribbon.RibbonGroup();
            this.grpFont = new Janus.Windows.Ribbon.RibbonGroup();
            this.grpParagraph = new Janus.Windows.Ribbon.RibbonGroup();
            this.grpEditing = new Janus.Windows.Ribbon.RibbonGroup();
            this.grpIlustrations = new Janus.Windows.Ribbon.RibbonGroup();
            this.cmdNew = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdOpen = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdSave = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdSaveAs = new Janus.Windows.Ribbon.DropDownCommand();
            this.separatorCommand1 = new Janus.Windows.Ribbon.SeparatorCommand();
            this.cmdExit = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdPasteOptions = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdPaste = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdPasteSpecial = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdCut = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdCopy = new Janus.Windows.Ribbon.ButtonCommand();
            this.buttonCommand1 = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdFontList = new Janus.Windows.Ribbon.ContainerControlCommand();
            this.cmdFontSize = new Janus.Windows.Ribbon.ComboBoxCommand();
            this.cmdFontBold = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdFontItalic = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdFontUnderline = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdFontStrikeout = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdBullets = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdAlignLeft = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdAlignCenter = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdAlignRight = new Janus.Windows.Ribbon.ButtonCommand();
            this.cmdFindOptions = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdFind = new Janus.Windows.Ribbon.DropDownCommand();
            this.cmdInsertPicture = new Janus.Windows.Ribbon.ButtonCommand();
            this.cboFontName = new Janus.Windows.EditControls.UIFontPicker();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            ((System.ComponentModel.ISupportInitialize)(this.ribbon1)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbon1
            // 
            this.ribbon1.ApplicationMenuCommands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdNew,
                        this.cmdOpen,
                        this.cmdSave,
                        this.cmdSaveAs,
                        this.separatorCommand1,
                        this.cmdExit});
            this.ribbon1.ContextualTabs.AddRange(new Janus.Windows.Ribbon.RibbonContextualTab[] {
                        this.cTabPictureTools});
            this.ribbon1.Dock = System.Windows.Forms.DockStyle.Top;
            this.ribbon1.Location = new System.Drawing.Point(0, 0);
            this.ribbon1.Name = "ribbon1";
            this.ribbon1.Size = new System.Drawing.Size(900, 60);
            this.ribbon1.TabIndex = 0;
            this.ribbon1.Tabs.AddRange(new Janus.Windows.Ribbon.RibbonTab[] {
                        this.tpHome,
                        this.tpInsert,
                        this.tpReview,
                        this.tpView});
            this.ribbon1.CommandClick += new Janus.Windows.Ribbon.CommandEventHandler(this.ribbon1_CommandClick);
            // 
            // tpHome
            // 
            this.tpHome.Groups.AddRange(new Janus.Windows.Ribbon.RibbonGroup[] {
                        this.grpClipboard,
                        this.grpFont,
                        this.grpParagraph,
                        this.grpEditing});
            this.tpHome.Key = "tpHome";
            this.tpHome.Text = "Home";
            // 
            // tpInsert
            // 
            this.tpInsert.Groups.AddRange(new Janus.Windows.Ribbon.RibbonGroup[] {
                        this.grpIlustrations});
            this.tpInsert.Key = "tpInsert";
            this.tpInsert.Text = "Insert";
            // 
            // tpReview
            // 
            this.tpReview.Key = "tpReview";
            this.tpReview.Text = "Review";
            // 
            // tpView
            // 
            this.tpView.Key = "tpView";
            this.tpView.Text = "View";
            // 
            // cTabPictureTools
            // 
            this.cTabPictureTools.Tabs.AddRange(new Janus.Windows.Ribbon.RibbonTab[] {
                        this.tbFormatTools});
            this.cTabPictureTools.Text = "Picture Tools";
            // 
            // tbFormatTools
            // 
            this.tbFormatTools.Key = "tbFormatTools";
            this.tbFormatTools.Text = "Format";
            // 
            // grpClipboard
            // 
            this.grpClipboard.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdPasteOptions,
                        this.cmdCut,
                        this.cmdCopy,
                        this.buttonCommand1});
            this.grpClipboard.Text = "Clipboard";
            // 
            // grpFont
            // 
            this.grpFont.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdFontList,
                        this.cmdFontSize,
                        this.cmdFontBold,
                        this.cmdFontItalic,
                        this.cmdFontUnderline,
                        this.cmdFontStrikeout});
            this.grpFont.Text = "Font";
            // 
            // grpParagraph
            // 
            this.grpParagraph.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdBullets,
                        this.cmdAlignLeft,
                        this.cmdAlignCenter,
                        this.cmdAlignRight});
            this.grpParagraph.Text = "Paragraph";
            // 
            // grpEditing
            // 
            this.grpEditing.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdFindOptions});
            this.grpEditing.Text = "Editing";
            // 
            // grpIlustrations
            // 
            this.grpIlustrations.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdInsertPicture});
            this.grpIlustrations.Text = "Illustrations";
            // 
            // cmdNew
            // 
            this.cmdNew.Key = "cmdNew";
            this.cmdNew.Text = "New";
            // 
            // cmdOpen
            // 
            this.cmdOpen.Key = "cmdOpen";
            this.cmdOpen.Text = "Open...";
            // 
            // cmdSave
            // 
            this.cmdSave.Key = "cmdSave";
            this.cmdSave.Text = "Save";
            // 
            // cmdSaveAs
            // 
            this.cmdSaveAs.Key = "cmdSaveAs";
            this.cmdSaveAs.Text = "Save As...";
            // 
            // separatorCommand1
            // 
            this.separatorCommand1.Key = "separatorCommand1";
            // 
            // cmdExit
            // 
            this.cmdExit.Key = "cmdExit";
            this.cmdExit.Text = "Exit";
            // 
            // cmdPasteOptions
            // 
            this.cmdPasteOptions.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdPaste});
            this.cmdPasteOptions.Key = "cmdPasteOptions";
            this.cmdPasteOptions.Text = "Paste";
            // 
            // cmdPaste
            // 
            this.cmdPaste.Key = "cmdPaste";
            this.cmdPaste.Text = "Paste";
            // 
            // cmdPasteSpecial
            // 
            this.cmdPasteSpecial.Key = "cmdPasteSpecial";
            this.cmdPasteSpecial.Text = "Paste Special...";
            // 
            // cmdCut
            // 
            this.cmdCut.Enabled = false;
            this.cmdCut.Key = "cmdCut";
            this.cmdCut.Text = "Cut";
            // 
            // cmdCopy
            // 
            this.cmdCopy.Enabled = false;
            this.cmdCopy.Key = "cmdCopy";
            this.cmdCopy.Text = "Copy";
            // 
            // buttonCommand1
            // 
            this.buttonCommand1.Key = "cmdClear";
            this.buttonCommand1.Text = "Clear";
            // 
            // cmdFontList
            // 
            this.cmdFontList.Control = this.cboFontName;
            this.cmdFontList.Key = "cmdFontList";
            // 
            // cmdFontSize
            // 
            this.cmdFontSize.ComboBox.Items.AddRange(new object[] {
                        8F,
                        9F,
                        10F,
                        11F,
                        12F,
                        14F,
                        16F,
                        18F,
                        20F,
                        24F,
                        28F,
                        36F,
                        48F,
                        72F});
            this.cmdFontSize.ComboBox.Size = new System.Drawing.Size(50, 21);
            this.cmdFontSize.Key = "cmdFontSize";
            // 
            // cmdFontBold
            // 
            this.cmdFontBold.CheckOnClick = true;
            this.cmdFontBold.Key = "cmdFontBold";
            this.cmdFontBold.Text = "B";
            // 
            // cmdFontItalic
            // 
            this.cmdFontItalic.CheckOnClick = true;
            this.cmdFontItalic.Key = "cmdFontItalic";
            this.cmdFontItalic.Text = "I";
            // 
            // cmdFontUnderline
            // 
            this.cmdFontUnderline.CheckOnClick = true;
            this.cmdFontUnderline.Key = "cmdFontUnderline";
            this.cmdFontUnderline.Text = "U";
            // 
            // cmdFontStrikeout
            // 
            this.cmdFontStrikeout.CheckOnClick = true;
            this.cmdFontStrikeout.Key = "cmdFontStrikeout";
            this.cmdFontStrikeout.Text = "abc";
            // 
            // cmdBullets
            // 
            this.cmdBullets.CheckOnClick = true;
            this.cmdBullets.Key = "cmdBullets";
            this.cmdBullets.Text = "Bullets";
            // 
            // cmdAlignLeft
            // 
            this.cmdAlignLeft.CheckOnClick = true;
            this.cmdAlignLeft.Key = "cmdAlignLeft";
            this.cmdAlignLeft.Text = "Align Left";
            // 
            // cmdAlignCenter
            // 
            this.cmdAlignCenter.CheckOnClick = true;
            this.cmdAlignCenter.Key = "cmdAlignCenter";
            this.cmdAlignCenter.Text = "Center";
            // 
            // cmdAlignRight
            // 
            this.cmdAlignRight.CheckOnClick = true;
            this.cmdAlignRight.Key = "cmdAlignRight";
            this.cmdAlignRight.Text = "Align Right";
            // 
            // cmdFindOptions
            // 
            this.cmdFindOptions.Commands.AddRange(new Janus.Windows.Ribbon.CommandBase[] {
                        this.cmdFind});
            this.cmdFindOptions.Key = "cmdFindOptions";
            this.cmdFindOptions.Text = "Find";
            // 
            // cmdFind
            // 
            this.cmdFind.Key = "cmdFind";
            this.cmdFind.Text = "Find...";
            // 
            // cmdInsertPicture
            // 
            this.cmdInsertPicture.CheckOnClick = true;
            this.cmdInsertPicture.Key = "cmdInsertPicture";
            this.cmdInsertPicture.Text = "Picture";
            // 
            // cboFontName
            // 
            this.cboFontName.Name = "cboFontName";
            this.cboFontName.Size = new System.Drawing.Size(160, 21);
            // 
            // richTextBox1
            // 
            this.richTextBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTextBox1.HideSelection = false;
            this.richTextBox1.Location = new System.Drawing.Point(0, 60);
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.Size = new System.Drawing.Size(900, 540);
            this.richTextBox1.TabIndex = 1;
            this.richTextBox1.Text = "";
            this.richTextBox1.SelectionChanged += new System.EventHandler(this.richTextBox1_CaretMoved);
            this.richTextBox1.SelectionChanged += new System.EventHandler(this.richTextBox1_SelectionChanged);
            this.richTextBox1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.richTextBox1_SelectionMade);
            this.richTextBox1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.richTextBox1_SelectionMade);
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.Filter = "Rich Text Format (*.rtf)|*.rtf";
            // 
            // saveFileDialog1
            // 
            this.saveFileDialog1.DefaultExt = "rtf";
            this.saveFileDialog1.Filter = "Rich Text Format (*.rtf)|*.rtf";
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(900, 600);
            this.Controls.Add(this.richTextBox1);
            this.Controls.Add(this.ribbon1);
            this.Name = "MainForm";
            this.Load += new System.EventHandler(this.MainForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ribbon1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
