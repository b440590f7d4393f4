Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Sub sJSSETALL(ByVal blnPaint As Boolean)
        Throw New NotImplementedException
    End Sub

    Public Sub sJchange(ByVal JJ As Integer, ByVal kind As Integer, ByVal intOld As Integer, ByVal intNew As Integer)
        Throw New NotImplementedException
    End Sub

    Public Sub sSchange(ByVal SS As Integer, ByVal kind As Integer, ByVal intOld As Integer, ByVal intNew As Integer, ByVal row As Integer)
        Throw New NotImplementedException
    End Sub

End Module
