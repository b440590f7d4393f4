' On a non-Cancel close, copies each session checkbox into PrintSettings flags, counts ticks in
' entry 0, and refuses more than 50; Cancel skips saving.
Option Explicit On
Public Class frmJyuSen
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Overrides Function Closes() As Boolean

        Dim i As Integer
        If Me.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then
            ' Entry 0 holds the count, not a flag, so it is reset before each tally.
            PrintSettings.gintPrnOptJyu(0).iNum = 0
            For i = 1 To Define.LastSessionIndex
                If chkSenPrn3(i).CheckState = CheckState.Checked Then
                    PrintSettings.gintPrnOptJyu(i).FLG = 1
                    PrintSettings.gintPrnOptJyu(0).iNum += 1
                Else
                    PrintSettings.gintPrnOptJyu(i).FLG = 0
                End If
            Next i
            ' With 51 ticked, the flags are already written, but the result becomes Cancel and
            ' False is returned.
            If PrintSettings.gintPrnOptJyu(0).iNum > 50 Then
                MsgBox("選択授業へ変換できる項目数は、50項目までです。", , "展開数の上限オーバー")
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

                Return False

            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Return True
        ElseIf Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

            Return True
        End If
    End Function

End Class
