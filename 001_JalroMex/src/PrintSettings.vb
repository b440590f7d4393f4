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

    Public Sub subGetReg(ByVal n As Integer)
        Throw New NotImplementedException
    End Sub

    Public Function fintLjikanT(ByRef cell As Define.tblINDH2020, ByVal TT As Integer) As Integer
        Throw New NotImplementedException
    End Function
End Module
