Option Strict Off
Option Explicit On

Partial Module MainAndSub

    '表の各要素を使える状態にする
    Public Sub InitTbClass(ByRef tb() As tblClass)
        For i As Integer = 0 To UBound(tb)
            tb(i).Initialize()
        Next
    End Sub
    Public Sub InitTbLesson(ByRef tb() As tblClass)
        InitTbClass(tb)
    End Sub
    Public Sub InitTbTeach(ByRef tb() As tblClass)
        InitTbClass(tb)
    End Sub
    Public Sub InitTbJYUGYO(ByRef tb() As TblAllJYUGYO)
        For i As Integer = 0 To UBound(tb)
            tb(i).Initialize()
        Next
    End Sub
    Public Sub InitTbGOUDO(ByRef tb() As TblAllJYUGYO)
        InitTbJYUGYO(tb)
    End Sub
    Public Sub InitTbINand2(ByRef tb() As tblIn2020)
        For i As Integer = 0 To UBound(tb)
            tb(i).Initialize()
        Next
    End Sub

    '授業１件の複写（配列も別にする）
    Public Function tJYUGYOClones(ByVal JJ As TblAllJYUGYO) As TblAllJYUGYO
        ' Initialize runs before anything is copied, so the result reflects JJ after that call.
        JJ.Initialize()
        tJYUGYOClones = JJ
        ' Array.Clone copies only the top level, so each jFlg char array is cloned separately
        ' below, keeping the copy's flags apart from the source's.
        tJYUGYOClones.CRLT = CType(JJ.CRLT.Clone, tblCRLT())
        For i As Integer = 0 To JJ.CRLT.GetUpperBound(0)
            If JJ.CRLT(i).jFlg IsNot Nothing Then tJYUGYOClones.CRLT(i).jFlg = CType(JJ.CRLT(i).jFlg.Clone, Char())
        Next
        ' intNKJH, intDnum, intHnum and iOPT are cloned without a Nothing check, so JJ must hold
        ' all four, while AvailableDays is cloned only when present.
        tJYUGYOClones.intNKJH = CType(JJ.intNKJH.Clone, tblNKJH())
        tJYUGYOClones.intDnum = CType(JJ.intDnum.Clone, Integer())
        tJYUGYOClones.intHnum = CType(JJ.intHnum.Clone, Integer())
        tJYUGYOClones.iOPT = CType(JJ.iOPT.Clone, Integer(,))
        If JJ.AvailableDays IsNot Nothing Then tJYUGYOClones.AvailableDays = CType(JJ.AvailableDays.Clone, Integer())
    End Function

    '元に戻すの設定を読み直す（fiRegCheck と同じキー）
    Public Sub LOAD_CTRL_FLOG()
        ' GetSetting returns the given default, 1 here and 0 below, when the key is missing, and
        ' Option Strict Off lets the returned string convert on assignment.
        ItteModosi.gintItteFLG = GetSetting("jalroMexT", "USER", "ITTE", 1)
        ItteModosi.gintItteView = GetSetting("jalroMexT", "OPTION", "ITTEVIEW", 0)
    End Sub

End Module
