' Menu handlers of the main form let the user pick a file to open or save, close the form, and
' arrange or close its MDI child windows. The open and save handlers both show a modal dialog
' owned by this form, start in the user's Documents folder and filter for text files. The window
' handlers pass a layout mode to LayoutMdi or close each child in turn. No state is kept between
' calls.
Partial Public Class frmMainNFE
    Inherits System.Windows.Forms.Form

    Private Sub OpenFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim OFD As New OpenFileDialog()
        ' The first filter entry is selected by default, so the dialog lists only .txt files until
        ' the user picks All Files.
        OFD.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        OFD.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"

        ' Passing Me makes this form the dialog's owner, and only OK reads the chosen path, so
        ' Cancel does nothing.
        If OFD.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim FILE_NAME As String = OFD.FileName

        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SFD As New SaveFileDialog
        SFD.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        SFD.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        If SFD.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim FILE_NAME As String = SFD.FileName
        End If
    End Sub

    Private Sub ExitToolsStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closing the MDI parent also closes its MDI child forms first.
        Me.Close()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrangeIconsToolStripMenuItem.Click
        ' ArrangeIcons moves only minimized children; open children keep their place.
        Me.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        ' Close all child forms of the parent.
        For Each ChildForm As Form In Me.MdiChildren
            ' MdiChildren returns an array, so closing a child inside the loop does not disturb
            ' the iteration; a child that cancels its FormClosing stays open.
            ChildForm.Close()
        Next
    End Sub
End Class
