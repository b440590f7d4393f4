Option Strict Off
Option Explicit On

Module AI2020
    Public Sub AllSJ_PrepareAI()
        Throw New NotImplementedException
    End Sub
End Module
