Option Strict Off
Option Explicit On

Module JKantan
    Public Sub Set_tNen()
        Throw New NotImplementedException
    End Sub
End Module
