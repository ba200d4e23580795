''' <summary>
''' A throwaway user profile for one test: ApplicationData and Desktop point into a temporary
''' folder, and the suite's programs run as child processes under it.
''' </summary>
Public Class Profile
    Implements IDisposable

    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "profile-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property DataFolder As String
        Get
            Return Path.Combine(Home, ".config", "Galrero", "DragDrop")
        End Get
    End Property
    Public ReadOnly Property Desktop As String
        Get
            Return Path.Combine(Home, "Desktop")
        End Get
    End Property

    Private Shared ThisProcess As Profile

    ''' <summary>Points this test process's own ApplicationData and Desktop at one throwaway profile.</summary>
    Public Shared Function UseForThisProcess() As Profile
        If ThisProcess Is Nothing Then
            ThisProcess = New Profile
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(ThisProcess.Home, ".config"))
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", ThisProcess.Desktop)
        End If
        Return ThisProcess
    End Function

    Public Sub New()
        Directory.CreateDirectory(Desktop)
    End Sub

    ''' <summary>
    ''' Runs a built program of the suite (beside the tests) and returns its exit code. When
    ''' answerAfterMs is above 0, Return is typed into the focused window after that time, as a user
    ''' closes a message box.
    ''' </summary>
    Public Function Run(program As String, timeoutMs As Integer, answerAfterMs As Integer, ParamArray args As String()) As Integer
        Dim start As New Diagnostics.ProcessStartInfo("mono")
        start.Arguments = """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & """"
        For Each arg In args
            start.Arguments &= " """ & arg & """"
        Next
        start.UseShellExecute = False
        start.EnvironmentVariables("HOME") = Home
        start.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(Home, ".config")
        start.EnvironmentVariables("XDG_DESKTOP_DIR") = Desktop
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using child = Diagnostics.Process.Start(start)
            If answerAfterMs > 0 AndAlso Not child.WaitForExit(answerAfterMs) Then
                Diagnostics.Process.Start("xdotool", "key Return").WaitForExit()
            End If
            If Not child.WaitForExit(timeoutMs) Then
                child.Kill()
                Throw New TimeoutException(program & " did not end")
            End If
            Return child.ExitCode
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Home, True)
    End Sub
End Class
