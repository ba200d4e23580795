Namespace App.DateStamp
''' <summary>
''' Asked when the main window is closed; Confirmed tells whether to write the changed dates and
''' end.
''' </summary>
Public Class ExitDialog
    Public Confirmed As Boolean = False

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Confirmed = True
        Me.Close()
    End Sub
End Class
End Namespace
