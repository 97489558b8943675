''' <summary>Layout pieces the dialogs share.</summary>
Friend Module DialogLayout

    ''' <summary>Adds a label and a drop-down list below it.</summary>
    Friend Sub AddRow(ByVal form As Form, ByVal caption As String, ByVal combo As ComboBox, ByVal name As String, ByVal top As Integer, Optional ByVal left As Integer = 12)
        combo.DropDownStyle = ComboBoxStyle.DropDownList
        combo.Location = New Point(left, top + 18)
        combo.Name = name
        combo.Size = New Size(200, 21)
        form.Controls.Add(New Label() With {.AutoSize = True, .Location = New Point(left, top), .Text = caption})
        form.Controls.Add(combo)
    End Sub

    ''' <summary>Adds a label and, at its right, the editor.</summary>
    Friend Sub AddField(ByVal form As Form, ByVal caption As String, ByVal editor As Control, ByVal top As Integer, ByVal size As Size)
        editor.Location = New Point(90, top)
        editor.Size = size
        form.Controls.Add(New Label() With {.AutoSize = True, .Location = New Point(12, top + 3), .Text = caption})
        form.Controls.Add(editor)
    End Sub

    ''' <summary>Adds OK and Cancel, Cancel below OK or across at its right, and makes the form a fixed dialog.</summary>
    Friend Function AddButtons(ByVal form As Form, ByVal left As Integer, Optional ByVal top As Integer = 12, Optional ByVal across As Boolean = False) As Button
        Dim ok As New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(left, top)}
        Dim cancel As New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = If(across, New Point(left + 81, top), New Point(left, top + 30))}
        form.Controls.AddRange(New Control() {ok, cancel})
        form.AcceptButton = ok
        form.CancelButton = cancel
        form.FormBorderStyle = FormBorderStyle.FixedDialog
        form.MaximizeBox = False
        form.MinimizeBox = False
        form.ShowInTaskbar = False
        form.StartPosition = FormStartPosition.CenterParent
        Return ok
    End Function

    ''' <summary>Click of a colour button: the colour chosen becomes the button's.</summary>
    Friend Sub PickColor(ByVal sender As Object, ByVal e As EventArgs)
        Dim button As Button = CType(sender, Button)
        Using dialog As New ColorDialog()
            dialog.Color = button.BackColor
            If dialog.ShowDialog(button.FindForm()) = DialogResult.OK Then button.BackColor = dialog.Color
        End Using
    End Sub
End Module
