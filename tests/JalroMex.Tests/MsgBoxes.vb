' Test helper: runs code that may show message boxes (or other dialogs, by form type), answers each
' one and keeps its text (a dialog's: its title).
' The tests share the program's globals, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module MsgBoxes
    Public Function Answer(ByVal action As Action, Optional ByVal reply As DialogResult = DialogResult.OK, Optional ByVal formType As String = "MessageBoxForm") As List(Of String)
        Dim shown As New List(Of String)
        WhileTicking(Sub()
                For Each f As Form In Application.OpenForms
                    If f.GetType.Name = formType AndAlso f.DialogResult = DialogResult.None Then
                        Dim text = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        shown.Add(If(text Is Nothing, f.Text, text.GetValue(f)))
                        f.DialogResult = reply
                        Exit For
                    End If
                Next
            End Sub, action)
        Return shown
    End Function

    ' The file dialog (Mono's own) is answered from a timer, as a user would: a file name typed
    ' in and Save/Open pressed, or Cancel pressed when the answer is empty. A dialog object that
    ' is shown again keeps its last result, so the buttons are pressed, and the titles are kept.
    Public Function AnswerFileDialog(ByVal answer As String, ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        WhileTicking(Sub()
                For Each f As Form In Application.OpenForms
                    If f.GetType.Name = "DialogForm" Then
                        shown.Add(f.Text)
                        Dim buttons = f.Controls.OfType(Of Button).Where(Function(b) b.Text <> "Help")
                        f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox))(1).Text = answer
                        If answer = "" Then buttons.First(Function(b) b.Text = "Cancel").PerformClick() Else buttons.First(Function(b) b.Text <> "Cancel").PerformClick()
                        Exit For
                    End If
                Next
            End Sub, action)
        Return shown
    End Function

    ' Runs action while tick runs every 50 ms on the UI thread, as the dialogs it answers are shown.
    Private Sub WhileTicking(ByVal tick As Action, ByVal action As Action)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub() tick()
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
    End Sub
End Module
