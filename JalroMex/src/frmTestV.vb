Option Strict Off
Option Explicit On

'学年の一覧（簡単設定）
Public Class frmTestV
    Inherits Form

    Shared _instance As frmTestV  'シングルトン

    Public Shared ReadOnly Property Instance() As frmTestV
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTestV
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' A single docked label receives all grade lines as one text.
    ''' </summary>
    Friend lblNen As New Label

    Public Sub New()
        lblNen.Dock = DockStyle.Fill
        Controls.Add(lblNen)
        MdiParent = MdiParentForm.Instance
        ClientSize = New Size(480, 240)
        Name = "frmTestV"
        Text = "学年の一覧"
    End Sub

    Private Sub frmTestV_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' The list is filled once at load; later data changes show only after frmTestV_Paint is
        ' called again.
        frmTestV_Paint(Me)
    End Sub

    '学年ごとのクラスを１行ずつ表示する
    Public Sub frmTestV_Paint(ByVal eventSender As Object)
        Dim n As Integer, strT As String = ""
        ' Each grade from 1 to intNenMAX gives its trimmed name, a full-width space, then strClass
        ' as stored, followed by CR LF. With intNenMAX 0 the label is emptied.
        For n = 1 To intNenMAX
            strT = strT & Trim(tNen(n).strName) & "　" & tNen(n).strClass & vbCrLf
        Next n
        lblNen.Text = strT
    End Sub
End Class
