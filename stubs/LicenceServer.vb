' STAND-IN: the licence server cannot be had here. This stand-in answers every request with a
' refusal, so the licence check (LicRegCheck) always fails and the program ends after its message.
Module LicenceServer
    Public Function Request(ByVal strKind As String, ByVal strData As String) As Boolean
        Return False
    End Function
End Module
