Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Drives forms as a user would: raises a control's protected event methods, and answers the
''' modal dialogs that open meanwhile.
''' </summary>
Public Module Ui

    Public Sub Raise(target As Control, method As String, args As EventArgs)
        Dim found As MethodInfo = Nothing
        Dim type = target.GetType()
        While found Is Nothing
            found = type.GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing)
            type = type.BaseType
        End While
        found.Invoke(target, {args})
    End Sub

    ''' <summary>
    ''' Runs action; each modal dialog it opens is handed to answer one tick after it is first
    ''' seen, once its Load has finished. Returns their count.
    ''' </summary>
    Public Function Answering(answer As Action(Of Form), action As Action) As Integer
        Dim seen As New HashSet(Of Form)
        Dim answered As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        If Not seen.Add(dialog) AndAlso answered.Add(dialog) Then answer(dialog)
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return answered.Count
    End Function

    ''' <summary>Clicks the message box button that reads text (Mono shows them in English).</summary>
    Public Sub Press(dialog As Form, text As String)
        dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub
End Module
