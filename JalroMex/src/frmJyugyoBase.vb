Option Strict Off
Option Explicit On

'授業の一覧からチェックで選ぶ画面の基本形（frmSentakuBase は選択授業）
Public Class frmJyugyoBase
    Inherits Form

    Friend WithEvents Frame4 As New Panel
    ''' <summary>
    ''' LowPer is the number of items per column in sChkSet; with 14, item 15 starts the second
    ''' column.
    ''' </summary>
    Public LowPer As Integer = 14
    ''' <summary>
    ''' Index 0 stays empty; items 1..n are rebuilt on each sChkSet call.
    ''' </summary>
    Public chkSenPrn3() As CheckBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Frame4.Dock = DockStyle.Fill
        Frame4.AutoScroll = True
        cmdOK.Text = "OK" : cmdOK.AutoSize = True
        cmdCancel.Text = "キャンセル" : cmdCancel.AutoSize = True
        Dim pnlBtn As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        pnlBtn.Controls.Add(cmdCancel)
        pnlBtn.Controls.Add(cmdOK)
        Controls.Add(Frame4)
        Controls.Add(pnlBtn)
    End Sub

    Private Sub frmJyugyoBase_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ListSet()
    End Sub

    ''' <summary>
    ''' The base form lists Sessions up to LastSessionIndex; frmSentakuBase overrides this to list
    ''' Sentaku.
    ''' </summary>
    Protected Overridable Sub ListSet()
        sChkSet(LastSessionIndex, Sessions)
    End Sub

    '1..n の項目をチェックボックスで並べる（LowPer 個ごとに次の列へ）。印刷指定 FLG=1 の項目はチェック済み
    Friend Sub sChkSet(ByVal n As Integer, ByVal T() As TblAllJYUGYO)
        ' Preserve keeps existing FLG values, so earlier choices show as checked again. Growing n
        ' adds entries with the default FLG, which shows unchecked.
        ReDim Preserve PrintSettings.gintPrnOptJyu(n)
        ReDim chkSenPrn3(n)
        Frame4.Controls.Clear()
        For i As Integer = 1 To n
            ' Column is (i-1)\LowPer and row is (i-1) Mod LowPer: with LowPer 14, item 16 goes to
            ' column 1, row 1, at (160, 24).
            chkSenPrn3(i) = New CheckBox With {.Text = i & " " & Trim(T(i).strName), .Checked = (PrintSettings.gintPrnOptJyu(i).FLG = 1),
                .Bounds = New Rectangle(((i - 1) \ LowPer) * 160, ((i - 1) Mod LowPer) * 24, 160, 24)}
            Frame4.Controls.Add(chkSenPrn3(i))
        Next i
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click, cmdCancel.Click
        ' Both buttons share this handler. DialogResult is set first because Closes reads it, and
        ' Close runs only when Closes returns True, so an override can keep the window open.
        Me.DialogResult = IIf(sender Is cmdOK, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
        If Closes() Then Me.Close()
    End Sub

    '選んだ項目の FLG を書く（Cancel では書かない）。True で閉じる
    Public Overridable Function Closes() As Boolean
        ' Entries 1..UBound(chkSenPrn3) are written, which needs sChkSet to have run during Load.
        If Me.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then
            For i As Integer = 1 To UBound(chkSenPrn3)
                PrintSettings.gintPrnOptJyu(i).FLG = IIf(chkSenPrn3(i).Checked, 1, 0)
            Next i
        End If
        Return True
    End Function
End Class

Public Class frmSentakuBase
    Inherits frmJyugyoBase

    Protected Overrides Sub ListSet()
        sChkSet(ChoiceCount, Sentaku)
    End Sub
End Class
