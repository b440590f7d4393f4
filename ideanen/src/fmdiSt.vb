''' <summary>
''' Main window: it reads saved settings through subGetReg when it loads, and its Open menu reads a
''' chosen timetable file while frmMsg is shown.
''' </summary>
Public Class fmdiSt

    Private Sub fmdiSt_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Call subGetReg()
    End Sub

    '時間割データファイルを開く
    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpen.Click
        gstrDESTPATH = fstrGetPathName(gconstFileoutOpen)
        If gstrDESTPATH = "" Then Exit Sub
        frmMsg.Show(Me)
        Call subGetNewFile()
        frmMsg.Hide()
        ' The title uses gstrDESTPATH as it stands after the read.
        If gstrDESTPATH <> "" Then Me.Text = "ideanen - " & IO.Path.GetFileName(gstrDESTPATH) Else Me.Text = "ideanen"
    End Sub
End Class
