Option Strict Off
Option Explicit On

Module AIgogo
    '授業の配置と残りコマ

    Public Structure tblNOKORI
        Public intNum As Integer '要素0では件数
        Public intK As Integer
        Public intJ As Integer
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
        Public Function RemoveCRLT(ByVal cos As Define.tblCRLT) As tblNOKORI
            Throw New NotImplementedException
        End Function
    End Structure

    Public errJUGYO As Integer
    Public errSJUGYO As Integer
    Public NOKORI() As tblNOKORI

    Public Sub sJSetKakutei(ByVal JJ As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sJSetTujyo(ByVal JJ As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer, ByVal knum As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sJSetKakutei2(ByVal SS As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        Throw New NotImplementedException
    End Sub
    Public Sub sJSetTujyo2(ByVal SS As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        Throw New NotImplementedException
    End Sub
End Module
