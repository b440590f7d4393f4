''' <summary>
''' Shows a partly hidden license key when the form loads, starts the activator with the user's ID
''' and key, and releases the key from this computer. Release runs only when one copy of the program
''' is running. It offers to save unsaved edits first, then asks for two confirmations.
''' </summary>
Public Class FrmAboutSupport

    Private Sub FrmAboutSupport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If "イデアのＡＩ時間割 2023 Pro 体験版　".Contains("体験版") Then
            LabelLicense.Text = "製品版ではここにライセンスキーの" & vbCrLf & "一部が表示されます。"
        Else
            ' Keeps characters 0–5 and 10–12 and puts fixed asterisks in place of the rest, so
            ' "ABCDEF1234GHIJ" shows as "ABCDEF****GHI****". The key must have at least 13
            ' characters.
            LabelLicense.Text = GStrUSERLicence.Substring(0, 6) & "****" & GStrUSERLicence.Substring(10, 3) & "****"
        End If
    End Sub

    Private Sub ButtonOpenActivator_Click(sender As Object, e As EventArgs) Handles ButtonOpenActivator.Click
        Try
            ' The user ID, the key and a literal 1, joined by spaces and passed to
            ' LaunchActivator.
            Dim LicDat As String = gstrUserID & " " & GStrUSERLicence & " 1"
            LaunchActivator(True, LicDat)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButtonLicenseRelease_Click(sender As Object, e As EventArgs) Handles ButtonLicenseRelease.Click
        Try
            Dim P() As Process = Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath))
            ' Exactly one process with this executable's name means no other copy is open.
            If Not P Is Nothing AndAlso P.Length = 1 Then
                If gintUpdateFlg <> 0 Then

                    Dim Rtn As MsgBoxResult = MsgBox("現在の編集内容をファイルに保存しますか", MsgBoxStyle.YesNoCancel, "終了の確認")
                    ' No skips saving and goes on; Cancel stops the release.
                    If Rtn = MsgBoxResult.Yes Then
                        MdiParentForm.Instance.menuSaveAs_Click(MdiParentForm.Instance.menuSaveAs, New EventArgs)
                    ElseIf Rtn = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If

                If MsgBox("このパソコン上でのライセンスキーの使用をやめ、ほかのパソコン上で利用できるようにします。" & vbCrLf & "よろしいですか？", MsgBoxStyle.OkCancel, "ライセンスキーの使用解除") = MsgBoxResult.Ok Then
                    If MsgBox("現在編集中の変更は破棄されます。ライセンスキーの使用を解除しますか？" & vbCrLf, MsgBoxStyle.OkCancel, "ライセンスキーの使用解除　最終確認") = MsgBoxResult.Ok Then
                        OptOutLicense()
                    End If
                End If
            Else
                MsgBox("まだ作業中のウィンドウがあるようです。他のイデアのAI時間割を閉じてからもう一度実行してください。", vbOKOnly, "ライセンスキーの使用解除　失敗")
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
