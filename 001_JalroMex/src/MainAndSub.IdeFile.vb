Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Function funGetIdeFile(ByVal strPath As String) As Integer
        Throw New NotImplementedException
    End Function

End Module
