Imports System.Drawing.Printing

''' <summary>
''' Print preview of a view's print document: its pages drawn on letter-size sheets, one at a time.
''' The pages are drawn here rather than through a print controller, so the preview works where no
''' printer is installed.
''' </summary>
Public Class frmPrintPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Page images drawn once by Show, in page order. The form created them, and OnFormClosed
    ''' disposes them.
    ''' </summary>
    Private mPages As New List(Of Image)
    ''' <summary>
    ''' Index into mPages of the page on view. ShowPage keeps it between 0 and the last page.
    ''' </summary>
    Private mPage As Integer
    Friend WithEvents tsPreview As ToolStrip
    Friend WithEvents tsbPrevious As ToolStripButton
    Friend WithEvents tsbNext As ToolStripButton
    Friend WithEvents tslPage As ToolStripLabel
    Friend WithEvents tsbClose As ToolStripButton
    Friend WithEvents picPage As PictureBox

    Public Sub New()
        Me.tsPreview = New ToolStrip()
        Me.tsbPrevious = New ToolStripButton("< &Previous")
        Me.tsbNext = New ToolStripButton("&Next >")
        Me.tslPage = New ToolStripLabel()
        Me.tsbClose = New ToolStripButton("&Close")
        Me.picPage = New PictureBox()
        ' The picture box sizes itself to the page, so this docked, scrolling panel lets a page
        ' larger than the window be scrolled.
        Dim pane As New Panel() With {.AutoScroll = True, .BackColor = SystemColors.AppWorkspace, .Dock = DockStyle.Fill}
        Me.SuspendLayout()
        Me.tsPreview.Items.AddRange(New ToolStripItem() {Me.tsbPrevious, Me.tsbNext, Me.tslPage, Me.tsbClose})
        Me.tsPreview.Name = "tsPreview"
        Me.picPage.Location = New Point(20, 20)
        Me.picPage.Name = "picPage"
        Me.picPage.SizeMode = PictureBoxSizeMode.AutoSize
        pane.Controls.Add(Me.picPage)
        Me.Controls.Add(pane)
        Me.Controls.Add(Me.tsPreview)
        Me.ClientSize = New Size(900, 700)
        Me.ShowInTaskbar = False
        Me.Text = "Print Preview"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Draws the document's pages and shows the first, in a window owned by the main form.</summary>
    Public Overloads Sub Show(ByVal document As PrintDocument, ByVal owner As Form)
        ' Instance and NonPublic flags reach the protected OnBeginPrint, OnPrintPage and
        ' OnEndPrint methods, which run the document's handlers in begin, pages, end order.
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' The document's print steps are its protected On... members, called as PrintDocument.Print calls them.
        Dim raise = Sub(name As String, e As EventArgs) GetType(PrintDocument).GetMethod(name, flags).Invoke(document, New Object() {e})
        raise("OnBeginPrint", New PrintEventArgs())
        ' more starts True, so at least one page is always drawn, which ShowPage(0) needs. The
        ' 500-page cap ends a document that keeps reporting more pages.
        Dim more As Boolean = True
        While more AndAlso mPages.Count < 500
            ' 850 by 1100 pixels at 100 dpi is an 8.5 by 11 inch sheet, so one pixel is one
            ' hundredth of an inch, the unit print coordinates use.
            Dim page As New Bitmap(850, 1100)
            page.SetResolution(100, 100)
            Using g As Graphics = Graphics.FromImage(page)
                g.Clear(Color.White)
                ' The margin bounds leave 100 units, one inch, on each side: 100 + 650 + 100 = 850
                ' wide and 100 + 900 + 100 = 1100 high.
                Dim e As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), document.DefaultPageSettings)
                raise("OnPrintPage", e)
                more = e.HasMorePages
            End Using
            mPages.Add(page)
        End While
        raise("OnEndPrint", New PrintEventArgs())
        ShowPage(0)
        Me.Owner = owner
        Me.Show()
    End Sub

    Private Sub ShowPage(ByVal index As Integer)
        ' Clamps the index. For example, Previous on page 0 asks for -1 and stays at 0, and with 3
        ' pages an index of 3 becomes 2.
        mPage = Math.Max(0, Math.Min(index, mPages.Count - 1))
        Me.picPage.Image = mPages(mPage)
        Me.tslPage.Text = String.Format("Page {0} of {1}", mPage + 1, mPages.Count)
        ' Previous and Next are disabled at the ends, so the clamp above is a second guard.
        Me.tsbPrevious.Enabled = mPage > 0
        Me.tsbNext.Enabled = mPage < mPages.Count - 1
    End Sub

    Private Sub tsPreview_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsPreview.ItemClicked
        If e.ClickedItem Is Me.tsbPrevious Then ShowPage(mPage - 1)
        If e.ClickedItem Is Me.tsbNext Then ShowPage(mPage + 1)
        If e.ClickedItem Is Me.tsbClose Then Me.Close()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' The base handler runs first, then every page bitmap this form drew is disposed.
        MyBase.OnFormClosed(e)
        For Each page As Image In mPages
            page.Dispose()
        Next
    End Sub
End Class
