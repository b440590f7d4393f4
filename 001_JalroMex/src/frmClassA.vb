Option Strict Off
Option Explicit On

'クラスの一覧
Public Class frmClassA
    Inherits Form

    Shared _instance As frmClassA  'シングルトン

    Public Shared ReadOnly Property Instance() As frmClassA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassA
            End If
            Return _instance
        End Get
    End Property

    Public Picture1() As PictureBox
    Friend WithEvents _Command3_1 As New Button

    Public Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Command3_1.Click
        Throw New NotImplementedException
    End Sub
End Class
