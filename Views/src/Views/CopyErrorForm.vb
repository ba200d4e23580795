' Displays source and destination detail text in labels, beeps once when loaded, and closes itself
' on the first refresh timer tick.
Namespace Views
Public Class CopyErrorForm
    ''' <summary>
    ''' Both fields are read only in Load, so set them before showing the form.
    ''' </summary>
    Public SourceDetailText As String
    Public DestinationDetailText As String
    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        Me.Close()
    End Sub

    Private Sub CopyErrorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SourceDetailLabel.Text = SourceDetailText
        DestinationDetailLabel.Text = DestinationDetailText
        My.Computer.Audio.PlaySystemSound( _
            System.Media.SystemSounds.Beep)

    End Sub

End Class
End Namespace
