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

    Public Sub menuSaveAs_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menuSaveAs.Click
        Throw New NotImplementedException
    End Sub

    Public Sub MRecent_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Throw New NotImplementedException
    End Sub

    Public Sub MRecent_Keydown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs)
        Throw New NotImplementedException
    End Sub
End Class
