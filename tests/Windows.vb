''' <summary>
''' Answers the modal windows that a job opens, as a user would: a timer started before the job
''' closes each message box and keeps its text, and answers each other modal window, such as a
''' file dialog, with the next of the given names typed into its active box and accepted, or,
''' for an empty name, cancels it.
''' </summary>
Friend Module Windows

    Function Answering(ByVal job As Action, ParamArray names() As String) As List(Of String)
        Dim messages As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim pending As New Queue(Of String)(names)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                        If box.GetType().Name = "MessageBoxForm" Then
                            messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                            box.Close()
                        ElseIf answered.Add(box) Then
                            Dim name As String = pending.Dequeue()
                            If name = "" Then
                                box.CancelButton.PerformClick()
                            Else
                                box.ActiveControl.Text = name
                                box.AcceptButton.PerformClick()
                            End If
                        End If
                    Next
                End Sub
            timer.Start()
            job()
        End Using
        Return messages
    End Function

End Module

''' <summary>Reaches the private members of a form that its own Load handler uses.</summary>
Friend Module Privates

    Sub CallPrivate(ByVal target As Object, ByVal name As String)
        target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, Nothing)
    End Sub

    Sub SetPrivate(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(target, value)
    End Sub

End Module
