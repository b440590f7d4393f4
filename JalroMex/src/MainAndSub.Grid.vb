Option Strict Off
Option Explicit On

Partial Module MainAndSub

    'クラス・教室・科目・先生の配置表を今の件数で作り直し、授業と選択授業を置き直す
    Public Sub sJSSETALL(ByVal blnPaint As Boolean)
        ' Each table is rebuilt to the current count, so indexes run 0 to that count and earlier
        ' placements are dropped.
        ReDim InClass2020(gintClass)
        ReDim InRoom2020(gintRoom)
        ReDim InLesson2020(gintLesson)
        ReDim InTeach2020(gintTeach)
        InitTbINand2(InClass2020)
        InitTbINand2(InRoom2020)
        InitTbINand2(InLesson2020)
        InitTbINand2(InTeach2020)
        ' Counters and NOKORI are cleared so the rebuild below starts from empty; NOKORI gets two
        ' elements, 0 and 1.
        gintKOMA = 0
        gintNOKORI = 0
        ReDim AIgogo.NOKORI(1)
        SETAllJUGYOSub()
        SETAllSJYUSub()
        ' Painting waits until both regular and selection sessions are placed.
        If blnPaint Then sfrmPaintALL()
    End Sub

    '授業 JJ のクラス(1)・教室(2)・科目(3)・先生(4)を intOld から intNew に替え、配置表も移す
    Public Sub sJchange(ByVal JJ As Integer, ByVal kind As Integer, ByVal intOld As Integer, ByVal intNew As Integer)
        ' Entries are removed under the old values and re-added under the new ones, keeping the
        ' tables matched to the session.
        sJPutAll(JJ, False, False)
        ' Only row 0 of a regular session's CRLT is changed.
        sCRLTchange(Sessions(JJ).CRLT(0), kind, intOld, intNew)
        sJPutAll(JJ, False, True)
    End Sub

    '選択授業 SS の行 row について同じことをする
    Public Sub sSchange(ByVal SS As Integer, ByVal kind As Integer, ByVal intOld As Integer, ByVal intNew As Integer, ByVal row As Integer)
        sJPutAll(SS, True, False)
        sCRLTchange(Sentaku(SS).CRLT(row), kind, intOld, intNew)
        sJPutAll(SS, True, True)
    End Sub

    Private Sub sCRLTchange(ByRef c As tblCRLT, ByVal kind As Integer, ByVal intOld As Integer, ByVal intNew As Integer)
        Select Case kind
            Case 1
                ' A field changes only when it equals intOld; a kind outside 1 to 4 changes
                ' nothing. Example: kind 2, intR 5, intOld 5, intNew 7 gives intR 7.
                If c.intC = intOld Then c.intC = intNew
            Case 2
                If c.intR = intOld Then c.intR = intNew
            Case 3
                If c.intL = intOld Then c.intL = intNew
            Case 4
                If c.intT = intOld Then c.intT = intNew
        End Select
    End Sub

    '配置済みの時間をすべて配置表に書き込む（bAdd=False で取り除く）
    Private Sub sJPutAll(ByVal JJ As Integer, ByVal blnSen As Boolean, ByVal bAdd As Boolean)
        Dim w As TblAllJYUGYO = If(blnSen, Sentaku(JJ), Sessions(JJ))
        For m As Integer = 1 To w.numMAX
            ' Slots start at 1, and a slot is written only when both its day and period numbers
            ' are above zero.
            If w.intDnum(m) > 0 And w.intHnum(m) > 0 Then AIgogo.sJPutPeriod(JJ, blnSen, m, w.intDnum(m), w.intHnum(m), bAdd)
        Next
    End Sub

End Module
