Imports System.Drawing.Printing

''' <summary>
''' Page setup of the calendar's print document: paper, orientation and margins (millimetres).
''' OK writes them into the document's default page settings, which the next print uses.
''' </summary>
Public Class PageSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set this before the form is shown: OnLoad and OK both read its DefaultPageSettings directly.
    ''' </summary>
    Public schedulePrintDocument As PrintDocument
    ''' <summary>
    ''' Sizes are in hundredths of an inch, so Letter is 8.5 by 11 inches. The combo items are added
    ''' in this order, so cboPaper.SelectedIndex indexes this array directly.
    ''' </summary>
    Private ReadOnly mPapers() As PaperSize = {New PaperSize("Letter", 850, 1100), New PaperSize("Legal", 850, 1400),
        New PaperSize("A4", 827, 1169), New PaperSize("A5", 583, 827)}
    Friend cboPaper As ComboBox
    Friend rbPortrait As RadioButton
    Friend rbLandscape As RadioButton
    ''' <summary>
    ''' Left, right, top, bottom: the same order as the captions, the margins read in OnLoad and the
    ''' Margins constructor in OK.
    ''' </summary>
    Friend nudMargins(3) As NumericUpDown
    Friend WithEvents btnOK As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"Left:", "Right:", "Top:", "Bottom:"}
        Dim grpMargins As New GroupBox()
        Me.cboPaper = New ComboBox()
        Me.rbPortrait = New RadioButton()
        Me.rbLandscape = New RadioButton()
        Me.SuspendLayout()
        Me.cboPaper.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboPaper.Name = "cboPaper"
        AddField(Me, "Paper size:", Me.cboPaper, 12, New Size(150, 21))
        For Each paper As PaperSize In mPapers
            Me.cboPaper.Items.Add(paper.PaperName)
        Next
        Me.rbPortrait.Location = New Point(12, 42)
        Me.rbPortrait.Name = "rbPortrait"
        Me.rbPortrait.Text = "Portrait"
        Me.rbLandscape.Location = New Point(130, 42)
        Me.rbLandscape.Name = "rbLandscape"
        Me.rbLandscape.Text = "Landscape"
        grpMargins.Location = New Point(12, 72)
        grpMargins.Size = New Size(228, 80)
        grpMargins.Text = "Margins (mm)"
        For i As Integer = 0 To 3
            Dim lbl As New Label()
            lbl.AutoSize = True
            lbl.Location = New Point(8 + (i Mod 2) * 110, 24 + (i \ 2) * 26)
            lbl.Text = captions(i)
            Me.nudMargins(i) = New NumericUpDown()
            Me.nudMargins(i).Location = New Point(55 + (i Mod 2) * 110, 22 + (i \ 2) * 26)
            Me.nudMargins(i).Name = "nudMargin"
            Me.nudMargins(i).Maximum = 100
            Me.nudMargins(i).Size = New Size(50, 20)
            Me.nudMargins(i).Value = 25
            grpMargins.Controls.Add(lbl)
            grpMargins.Controls.Add(Me.nudMargins(i))
        Next
        Me.Controls.AddRange(New Control() {Me.rbPortrait, Me.rbLandscape, grpMargins})
        Me.btnOK = AddButtons(Me, 84, 164, True)
        Me.ClientSize = New Size(254, 199)
        Me.Text = "Page Setup"
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim settings As PageSettings = schedulePrintDocument.DefaultPageSettings
        ' Without an installed printer the settings cannot be read (Mono throws); the form then starts from its defaults.
        Me.rbPortrait.Checked = True
        ' These defaults are set before the printer check, so the early return still leaves a
        ' valid selection for OK to index mPapers with.
        Me.cboPaper.SelectedIndex = 0
        If Not settings.PrinterSettings.IsValid Then Return
        ' FindIndex gives -1 when no listed paper has exactly the printer's width and height, and
        ' Math.Max turns that into Letter at index 0.
        Me.cboPaper.SelectedIndex = Math.Max(0, Array.FindIndex(mPapers, Function(p) p.Width = settings.PaperSize.Width AndAlso p.Height = settings.PaperSize.Height))
        Me.rbLandscape.Checked = settings.Landscape
        Dim margins() As Integer = {settings.Margins.Left, settings.Margins.Right, settings.Margins.Top, settings.Margins.Bottom}
        ' For example, a 100 (one inch) margin gives 25.4, which rounds to 25 mm. Math.Min keeps
        ' the value within the spinner's Maximum of 100, because a larger Value would throw.
        For i As Integer = 0 To 3
            ' Margins are kept in hundredths of an inch.
            Me.nudMargins(i).Value = Math.Min(100, Math.Round(margins(i) * 0.254D))
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim settings As PageSettings = schedulePrintDocument.DefaultPageSettings
        Dim m(3) As Integer
        For i As Integer = 0 To 3
            ' This is the reverse of OnLoad: 25 mm / 0.254 = 98.4, stored as 98. A one-inch margin
            ' opened and saved with OK therefore comes back as 98, not 100.
            m(i) = CInt(Math.Round(Me.nudMargins(i).Value / 0.254D))
        Next
        settings.PaperSize = mPapers(Me.cboPaper.SelectedIndex)
        settings.Landscape = Me.rbLandscape.Checked
        settings.Margins = New Margins(m(0), m(1), m(2), m(3))
    End Sub
End Class
