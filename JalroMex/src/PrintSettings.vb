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
        ' n = 0 reads the section named by gstrPrtReg, and any other n reads the section with that
        ' number, e.g. n = 3 gives "Print3". A missing key yields 0.
        Dim strSec As String = "Print" & IIf(n = 0, gstrPrtReg, CStr(n))
        gintFRAME = GetSetting("jalroMexT", strSec, "FRAME", 0)
        gintSenflg = GetSetting("jalroMexT", strSec, "Senflg", 0)
        gintSenClsflg = GetSetting("jalroMexT", strSec, "SenClsflg", 0)
    End Sub

    '先生 TT のコマの種類：0 なし、1 通常、2 学活などの科目（sSJTanninCHG の名前）、3 特別な授業、4 その両方
    Public Function fintLjikanT(ByRef cell As Define.tblINDH2020, ByVal TT As Integer) As Integer
        ' Only the first entry in 1..IntNumZero that gives teacher TT a lesson decides the result;
        ' 0 is returned when none does.
        Dim i, r, L As Integer
        Dim w As Define.TblAllJYUGYO
        fintLjikanT = 0
        For i = 1 To cell.IntNumZero
            L = 0
            ' Entries below 29 check only slot 0 of Sessions. Others scan the Sentaku slots from
            ' intCRLTMAX down to 1, keeping those that pass AIgogo.fJFlg, so the lowest matching
            ' slot wins.
            If cell.IntNKJH_AR(i).intHOPT < 29 Then
                w = Sessions(cell.IntNKJH_AR(i).intNum)
                If w.CRLT(0).intT = TT Then L = w.CRLT(0).intL
            Else
                w = Sentaku(cell.IntNKJH_AR(i).intNum)
                For r = w.intCRLTMAX To 1 Step -1
                    If w.CRLT(r).intT = TT AndAlso AIgogo.fJFlg(w.CRLT(r), cell.IntNKJH_AR(i).intKnum) Then L = w.CRLT(r).intL
                Next
            End If
            If L > 0 Then
                fintLjikanT = 1
                Select Case Trim(Lesson(L).strName)
                    Case "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                        fintLjikanT = 2
                End Select
                ' A special lesson adds 2: an LHR lesson with intSpecialP 1 returns 4, and a plain
                ' one returns 3.
                If w.intSpecialP > 0 Then fintLjikanT += 2
                Exit Function
            End If
        Next
    End Function
End Module
