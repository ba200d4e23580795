''' <summary>
''' Shows the copy-error form with a source and destination path and checks that both labels show
''' them. It then pumps messages until the form's refresh timer, cut to 100 ms, hides the form,
''' giving up after ten seconds.
''' </summary>
Public Class CopyErrorFormTests

    <Fact>
    Public Sub ShowsBothTextsAndClosesThroughItsTimer()
        Using form As New Views.CopyErrorForm
            form.SourceDetailText = "C:\src\a.txt"
            form.DestinationDetailText = "D:\dst\a.txt"
            form.RefreshTimer.Interval = 100
            form.Show()

            Assert.Equal("C:\src\a.txt", form.SourceDetailLabel.Text)
            Assert.Equal("D:\dst\a.txt", form.DestinationDetailLabel.Text)
            Dim until = Now.AddSeconds(10)
            While form.Visible AndAlso Now < until
                Windows.Forms.Application.DoEvents()
            End While
            Assert.False(form.Visible)
        End Using
    End Sub
End Class
