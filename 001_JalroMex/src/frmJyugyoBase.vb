Option Strict Off
Option Explicit On

'授業の一覧からチェックで選ぶ画面の基本形（frmSentakuBase は選択授業）
Public Class frmJyugyoBase
    Inherits Form

    Friend WithEvents Frame4 As New Panel
    Public LowPer As Integer = 14
    Public chkSenPrn3() As CheckBox

    Public Overridable Function Closes() As Boolean
        Throw New NotImplementedException
    End Function
End Class

Public Class frmSentakuBase
    Inherits frmJyugyoBase
End Class
