''' <summary>
''' Closing this main window ends the whole application through Application.Exit.
''' </summary>
Public Class MDIParent1
    Private Sub MDIParent1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub
End Class
