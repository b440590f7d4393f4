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

    Public Sub frmTestV_Paint(ByVal eventSender As Object)
        Throw New NotImplementedException
    End Sub
End Class
