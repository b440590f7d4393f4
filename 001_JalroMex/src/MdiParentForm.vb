Option Strict Off
Option Explicit On

'メインのMDIフォーム（フォーム名 mdi2020）
Public Class MdiParentForm

    Shared _instance As MdiParentForm  'シングルトン

    Public Shared ReadOnly Property Instance() As MdiParentForm
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New MdiParentForm
            End If
            Return _instance
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    '名前を付けて保存
    Public Sub menuSaveAs_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuSaveAs.Click
        Dim strFile As String = fstrGetPathName(-2, gstrDESTPATH)
        If strFile = "" Then Exit Sub
        If funPutIdeFile(strFile) <> 0 Then Exit Sub
        gstrDESTPATH = strFile
        Call SeparatePathAndFile(strFile, gstrDataPathName, gstrDataFileName)
        Call subPutRecentFiles(strFile)
        Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName
        gintUpdateFlg = 0
    End Sub

    '最近使ったファイルを開く
    Public Sub MRecent_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Call fintOpenFile(eventSender.Text)
    End Sub

    '選んでいる最近使ったファイルを Delete キーで一覧から削除
    Public Sub MRecent_Keydown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs)
        If eventArgs.KeyCode <> Keys.Delete Then Exit Sub
        For Each item As ToolStripItem In menuFile.DropDownItems
            If item.Selected AndAlso item.Name Like "MRecent#*" Then
                Call subCutRecentFiles(item.Text)
                Call RegSort(0)
                Exit Sub
            End If
        Next
    End Sub

    'ファイルメニューを開くたびに最近使ったファイルの一覧を作り直す
    Private Sub menuFile_DropDownOpening(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuFile.DropDownOpening
        Call RegSort(0)
    End Sub
End Class
