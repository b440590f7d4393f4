Public Class REMOVEcrlfTextBox
    Inherits TextBox
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Dim TxtChk As String
        TxtChk = Me.Text
        Try
            If TxtChk.Contains(vbCr) OrElse TxtChk.Contains(vbLf) Then
                ' Setting Text runs this handler again. The second pass finds no line break and
                ' deals with commas and the base handler on the new text, so this pass ends here.
                Me.Text = TxtChk.Replace(vbCr, "").Replace(vbLf, "").Replace("""", "")
                Exit Sub
            End If

            If Me.Parent IsNot Nothing AndAlso TxtChk.Contains(",") Then
                Dim CurrentControl As Control = Me.Parent
                Dim ControlDeep As Integer = 0
                ' Walks up at most 20 parents to find the form that holds this box.
                Do While CurrentControl IsNot Nothing AndAlso Not TypeOf CurrentControl Is Form AndAlso ControlDeep < 20
                    CurrentControl = CurrentControl.Parent
                    ControlDeep += 1
                Loop

                Select Case CurrentControl.GetType
                    ' Setup and print forms keep commas unchanged.
                    Case My.Forms.PrnSetT.GetType, My.Forms.PrnSet2.GetType, My.Forms.PrnPICS.GetType, My.Forms.frmTsuika.GetType, My.Forms.frmSetteiWZ1b.GetType, My.Forms.frmSetteiWZ1a.GetType, My.Forms.frmMeisyoAdd.GetType, My.Forms.frmMerBName.GetType, My.Forms.frmOption.GetType, My.Forms.frmSetteiWZ.GetType
                    Case My.Forms.frmSetteiWZ2.GetType
                        ' On this form, only these two boxes have commas removed.
                        If Me.Name = "textID" OrElse Me.Name = "TextName" Then
                            Me.Text = TxtChk.Replace(",", "")
                            MsgBox("データにコンマ文字を含めることはできません。", , "禁則文字列")
                        End If
                    Case Else
                        MsgBox("データにコンマ文字を含めることはできません。", , "禁則文字列")
                        ' Holding Ctrl lets the user keep the comma after a second warning.
                        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                            If MsgBox("データにコンマ文字を含めることはできません。強制的に実行すると、データが破損する可能性が高いです。続行しますか？", vbOKCancel, "禁則文字列") = vbOK Then
                            Else
                                Me.Text = TxtChk.Replace(",", "")
                            End If
                        Else
                            Me.Text = TxtChk.Replace(",", "")
                        End If
                End Select
            End If

        Catch ex As Exception

        End Try
        ' Exceptions above are swallowed, so the base handler always runs (for a text with line
        ' breaks, in the pass that the new text starts).
        MyBase.OnTextChanged(e)
    End Sub
    Public Sub ForceLeave()
        Me.OnLeave(New EventArgs())
    End Sub
End Class
