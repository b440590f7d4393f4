Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Function subGetiddFILE(ByVal strPath As String, ByVal strSections As String) As Integer
        Throw New NotImplementedException
    End Function

End Module
