Option Strict Off
Option Explicit On

'起動時のフォーム
Public Class frmKidou
    Inherits Form

    Shared _instance As frmKidou  'シングルトン

    Public Shared ReadOnly Property Instance() As frmKidou
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKidou
            End If
            Return _instance
        End Get
    End Property
End Class

Public Class frmKidouSP
    Inherits frmKidou

    Shared _instance As frmKidouSP  'シングルトン

    Public Shared Shadows ReadOnly Property Instance() As frmKidouSP
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKidouSP
            End If
            Return _instance
        End Get
    End Property
End Class
