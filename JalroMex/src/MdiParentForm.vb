Option Strict Off
Option Explicit On

'メインのMDIフォーム（フォーム名 mdi2020）
Public Class MdiParentForm

    ''' <summary>
    ''' Backing field for Instance; it is replaced whenever it is Nothing or its form has been
    ''' disposed.
    ''' </summary>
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
        ' An empty result from fstrGetPathName ends the sub before anything is written; a nonzero
        ' result from funPutIdeFile leaves the path, the name pair, the title and gintUpdateFlg
        ' unchanged.
        Dim strFile As String = fstrGetPathName(-2, gstrDataPathName & gstrDataFileName)
        If strFile = "" Then Exit Sub
        If funPutIdeFile(strFile) <> 0 Then Exit Sub
        ' menuSave compares gstrDESTPATH with gstrDataPathName & gstrDataFileName, the pair set on
        ' the next line; when they match, Save writes to gstrDESTPATH without asking for a name.
        gstrDESTPATH = strFile
        Call SeparatePathAndFile(strFile, gstrDataPathName, gstrDataFileName)
        Call subPutRecentFiles(strFile)
        Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName
        gintUpdateFlg = 0
    End Sub

    '開く（起動時のフォームからも）。それまでのファイルのウィンドウを閉じてから開く
    Public Sub menuOpen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuOpen.Click
        Dim strFile As String = fstrGetPathName(3, "")
        If strFile = "" Then Exit Sub
        ' Windows are unloaded only after a path was returned, so an empty result leaves the open
        ' windows untouched.
        Call subUNLoadAll()
        Call fintOpenFile(strFile)
    End Sub

    '上書き保存。タイトルのファイル（読み込んだ .idd は別名）でなければ名前を付けて保存
    Private Sub menuSave_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuSave.Click
        ' Save As runs whenever the two differ; gintUpdateFlg is cleared only when the write
        ' returns 0.
        If gstrDataPathName & gstrDataFileName <> gstrDESTPATH Then
            Call menuSaveAs_Click(eventSender, eventArgs)
        ElseIf funPutIdeFile(gstrDESTPATH) = 0 Then
            gintUpdateFlg = 0
        End If
    End Sub

    '終了
    Private Sub menuEnd_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuEnd.Click
        Close()
    End Sub

    '最近使ったファイルを開く
    Public Sub MRecent_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Call subUNLoadAll()
        Call fintOpenFile(eventSender.Text)
    End Sub

    '選んでいる最近使ったファイルを Delete キーで一覧から削除
    Public Sub MRecent_Keydown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs)
        If eventArgs.KeyCode <> Keys.Delete Then Exit Sub
        ' Like "MRecent#*" needs the name to go on with a digit. The first selected match is cut
        ' and the list rebuilt, so one Delete press removes at most one entry.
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
