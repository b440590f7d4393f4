Option Strict Off
Option Explicit On

Module PrintSettings
    '印刷の設定

    Public Structure PrinterTableRow
        Public strName As String
        Public intNum As Integer
    End Structure

    Public gintPrnOptJyu() As Define.tblOptFLG
    Public gintPrinter As Boolean

    '印刷の設定を読む（n=0 は現在の印刷設定 gstrPrtReg）
    Public Sub subGetReg(ByVal n As Integer)
        Dim strSec As String = "Print" & IIf(n = 0, gstrPrtReg, CStr(n))
        gintFRAME = GetSetting("jalroMexT", strSec, "FRAME", 0)
        gintSenflg = GetSetting("jalroMexT", strSec, "Senflg", 0)
        gintSenClsflg = GetSetting("jalroMexT", strSec, "SenClsflg", 0)
    End Sub

    Public Function fintLjikanT(ByRef cell As Define.tblINDH2020, ByVal TT As Integer) As Integer
        Throw New NotImplementedException
    End Function
End Module
