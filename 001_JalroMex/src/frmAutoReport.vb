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

    Public Sub frmAutoReport_Paint(ByVal eventSender As Object)
        Throw New NotImplementedException
    End Sub
End Class
