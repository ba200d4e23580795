' Shows the copy-error dialog with the source and destination texts given on the command line.
Module Program
    Sub Main(ByVal args As String())
        Dim form As New Views.CopyErrorForm
        form.SourceDetailText = args(0)
        form.DestinationDetailText = args(1)
        System.Windows.Forms.Application.Run(form)
    End Sub
End Module
