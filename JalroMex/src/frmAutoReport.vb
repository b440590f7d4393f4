Option Strict Off
Option Explicit On

'配置したコマと残りのコマの報告
Public Class frmAutoReport
    Inherits Form

    Shared _instance As frmAutoReport  'シングルトン

    Public Shared ReadOnly Property Instance() As frmAutoReport
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmAutoReport
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The label is not WithEvents; only its Text is written, by frmAutoReport_Paint.
    ''' </summary>
    Friend lblReport As New Label

    Public Sub New()
        lblReport.Dock = DockStyle.Fill
        lblReport.Font = New Font(lblReport.Font.FontFamily, 12)
        Controls.Add(lblReport)
        MdiParent = MdiParentForm.Instance
        ClientSize = New Size(320, 120)
        Name = "frmAutoReport"
        Text = "配置の報告"
    End Sub

    '配置したコマ数と残りのコマ数を表示する
    Public Sub frmAutoReport_Paint(ByVal eventSender As Object)
        lblReport.Text = "全コマ数　" & gintKOMA & vbCrLf &
                         "配置済み　" & (gintKOMA - gintNOKORI) & vbCrLf &
                         "残り　　　" & gintNOKORI
    End Sub
End Class
