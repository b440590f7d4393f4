Option Strict Off
Option Explicit On

'全体の時間割（クラス×曜日時限）
Public Class frmTenall2
    Inherits Form

    Shared _instance As frmTenall2  'シングルトン

    Public Shared ReadOnly Property Instance() As frmTenall2
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTenall2
            End If
            Return _instance
        End Get
    End Property

    Public Sub sNarabiSET()
        Throw New NotImplementedException
    End Sub
    Public Sub ReDesigner()
        Throw New NotImplementedException
    End Sub
    Public Sub frmTenall2_Paint(ByVal eventSender As Object)
        Throw New NotImplementedException
    End Sub
End Class

Public Class frmClassJA
    Inherits Form

    Shared _instance As frmClassJA  'シングルトン

    Public Shared ReadOnly Property Instance() As frmClassJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassJA
            End If
            Return _instance
        End Get
    End Property

    Public Sub frmClassJA_Paint(ByVal eventSender As Object)
        Throw New NotImplementedException
    End Sub
End Class

Public Class frmTeachJA
    Inherits Form

    Shared _instance As frmTeachJA  'シングルトン

    Public Shared ReadOnly Property Instance() As frmTeachJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTeachJA
            End If
            Return _instance
        End Get
    End Property

    Public Sub frmTeachJA_Paint(ByVal eventSender As Object)
        Throw New NotImplementedException
    End Sub
End Class
