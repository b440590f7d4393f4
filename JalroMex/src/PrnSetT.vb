Option Strict Off
Option Explicit On

'印刷の設定
Public Class PrnSetT
    Inherits Form

    Shared _instance As PrnSetT  'シングルトン

    Public Shared ReadOnly Property Instance() As PrnSetT
        Get
            ' A disposed form is replaced, so code still holding the old reference does not see
            ' the new one.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnSetT
            End If
            Return _instance
        End Get
    End Property
End Class

'以下は型の判定にだけ使うフォーム
Public Class PrnSet2
    Inherits Form
End Class
Public Class PrnPICS
    Inherits Form
End Class
Public Class frmTsuika
    Inherits Form
End Class
Public Class frmSetteiWZ
    Inherits Form
End Class
Public Class frmSetteiWZ1a
    Inherits Form
End Class
Public Class frmSetteiWZ1b
    Inherits Form
End Class
''' <summary>
''' frmSetteiWZ2 is the one type REMOVEcrlfTextBox treats apart, stripping commas only from its
''' textID and TextName boxes.
''' </summary>
Public Class frmSetteiWZ2
    Inherits Form
End Class
Public Class frmMeisyoAdd
    Inherits Form
End Class
Public Class frmMerBName
    Inherits Form
End Class
Public Class frmOption
    Inherits Form
End Class
