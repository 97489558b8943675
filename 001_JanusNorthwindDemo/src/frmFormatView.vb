Imports Janus.Windows.GridEX

''' <summary>Format View dialog: table or card view, the group-by box, grid lines and font of the grid.</summary>
Public Class frmFormatView
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboView As ComboBox
    Friend WithEvents chkGroupByBox As CheckBox
    Friend WithEvents cboGridLines As ComboBox
    Friend WithEvents lblFont As Label
    Friend WithEvents btnFont As Button

    Public Sub New()
        Me.cboView = New ComboBox()
        Me.chkGroupByBox = New CheckBox()
        Me.cboGridLines = New ComboBox()
        Me.lblFont = New Label()
        Me.btnFont = New Button()
        Me.SuspendLayout()
        AddRow(Me, "View", Me.cboView, "cboView", 12)
        ' Index 0 is Table and index 1 is Card; ShowDialog maps between these indexes and View
        ' values.
        Me.cboView.Items.AddRange(New String() {"Table", "Card"})
        Me.chkGroupByBox.AutoSize = True
        Me.chkGroupByBox.Location = New Point(12, 64)
        Me.chkGroupByBox.Name = "chkGroupByBox"
        Me.chkGroupByBox.Text = "Show group by box"
        Me.Controls.Add(Me.chkGroupByBox)
        AddRow(Me, "Grid lines", Me.cboGridLines, "cboGridLines", 92)
        ' The items are the GridLines enum names. ShowDialog selects one by ToString and turns the
        ' choice back with Enum.Parse.
        Me.cboGridLines.Items.AddRange([Enum].GetNames(GetType(GridLines)))
        ' The label is both the font sample and its store: on OK its Font is applied to the grid.
        Me.lblFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFont.Location = New Point(12, 150)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New Size(200, 24)
        Me.lblFont.TextAlign = ContentAlignment.MiddleLeft
        Me.btnFont.Location = New Point(220, 150)
        Me.btnFont.Name = "btnFont"
        Me.btnFont.Text = "&Font..."
        Me.Controls.AddRange(New Control() {Me.lblFont, Me.btnFont})
        AddButtons(Me, 310)
        Me.ClientSize = New Size(400, 190)
        Me.Text = "Format View"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Shows the grid's settings; OK applies them. The font is the one shown in its sample label.</summary>
    Public Overloads Function ShowDialog(ByVal grid As GridEX, ByVal owner As Form) As DialogResult
        ' Any view other than CardView shows as Table, and on OK Table becomes TableView.
        Me.cboView.SelectedIndex = If(grid.View = View.CardView, 1, 0)
        Me.chkGroupByBox.Checked = grid.GroupByBoxVisible
        Me.cboGridLines.SelectedItem = grid.GridLines.ToString()
        ' Setting the font raises FontChanged, whose handler writes the font's description into
        ' the label.
        Me.lblFont.Font = grid.Font
        Dim result As DialogResult = MyBase.ShowDialog(owner)
        If result = DialogResult.OK Then
            ' All four settings are applied inside one initialization block.
            CType(grid, System.ComponentModel.ISupportInitialize).BeginInit()
            grid.View = If(Me.cboView.SelectedIndex = 1, View.CardView, View.TableView)
            grid.GroupByBoxVisible = Me.chkGroupByBox.Checked
            grid.GridLines = CType([Enum].Parse(GetType(GridLines), CStr(Me.cboGridLines.SelectedItem)), GridLines)
            grid.Font = Me.lblFont.Font
            CType(grid, System.ComponentModel.ISupportInitialize).EndInit()
        End If
        Return result
    End Function

    Private Sub lblFont_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblFont.FontChanged
        ' Produces text such as "Tahoma, 8.25pt".
        Me.lblFont.Text = Me.lblFont.Font.Name & ", " & Me.lblFont.Font.SizeInPoints & "pt"
    End Sub

    Private Sub btnFont_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFont.Click
        Using dialog As New FontDialog()
            ' The dialog starts from the sample's font. Cancel leaves the sample unchanged, and
            ' Using disposes the dialog either way.
            dialog.Font = Me.lblFont.Font
            If dialog.ShowDialog(Me) = DialogResult.OK Then Me.lblFont.Font = dialog.Font
        End Using
    End Sub
End Class
