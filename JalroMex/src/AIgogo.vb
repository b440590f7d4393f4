Option Strict Off
Option Explicit On

Module AIgogo
    '授業の配置と残りコマ

    '残りコマ（配置されていない授業のかたまり）。要素0の intNum は件数
    Public Structure tblNOKORI
        Public intNum As Integer '授業（選択授業）の番号。要素0では件数
        Public intK As Integer   '先頭の時間番号 intKnum
        Public intJ As Integer   'かたまりの時間数
        Public intHOPT As Integer '29未満は授業、29を超えると選択授業
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
        ' cos の項目が1の分類だけを残した写し（ERASE_BY_CRLT）
        Public Function RemoveCRLT(ByVal cos As Define.tblCRLT) As tblNOKORI
            RemoveCRLT = Me
            RemoveCRLT.intC *= cos.intC
            RemoveCRLT.intR *= cos.intR
            RemoveCRLT.intL *= cos.intL
            RemoveCRLT.intT *= cos.intT
        End Function
    End Structure

    Public errJUGYO As Integer
    Public errSJUGYO As Integer
    ''' <summary>
    ''' Slot 0 holds only the count, in intNum. Records fill slots 1 to that count and are appended
    ''' by sNokoriAdd.
    ''' </summary>
    Public NOKORI() As tblNOKORI

    '確定コマ：授業 JJ の時間 k から j 時間（0 は k と同じ intJnum の時間）を d 曜日 h 時限から書き込む
    Public Sub sJSetKakutei(ByVal JJ As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        sJSetBlock(JJ, False, k, j, d, h)
    End Sub
    '通常コマ：曜日・時限があれば書き込み、なければ残りコマへ
    Public Sub sJSetTujyo(ByVal JJ As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer, ByVal knum As Integer)
        ' A block is written only when both day and period are above 0. Otherwise it is queued in
        ' NOKORI under time number knum.
        If d > 0 And h > 0 Then
            sJSetBlock(JJ, False, k, j, d, h)
        Else
            sNokoriAdd(JJ, False, k, j, knum)
        End If
    End Sub
    '選択授業 SS の確定コマ
    Public Sub sJSetKakutei2(ByVal SS As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        sJSetBlock(SS, True, k, j, d, h)
    End Sub
    '選択授業 SS の通常コマ
    Public Sub sJSetTujyo2(ByVal SS As Integer, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        If d > 0 And h > 0 Then
            sJSetBlock(SS, True, k, j, d, h)
        Else
            ' Unlike sJSetTujyo, the time number for the queued block comes from the choice's own
            ' entry k.
            sNokoriAdd(SS, True, k, j, Sentaku(SS).intNKJH(k).intKnum)
        End If
    End Sub

    'かたまりの時間数（j が 0 なら k から同じ intJnum が続く数）
    Private Function fBlockLen(ByRef w As Define.TblAllJYUGYO, ByVal k As Integer, ByVal j As Integer) As Integer
        ' A given length is cut to the entries left from k to numMAX. For example, numMAX 6, k 5
        ' and j 4 give 2.
        If j > 0 Then Return Math.Min(j, w.numMAX - k + 1)
        fBlockLen = 0
        ' With j at 0, entries are counted from k while intJnum equals that of entry k, so intJnum
        ' 3, 3, 3, 4 from k gives 3. The bound test comes first, so no entry past numMAX is read.
        Do While k + fBlockLen <= w.numMAX AndAlso w.intNKJH(k + fBlockLen).intJnum = w.intNKJH(k).intJnum
            fBlockLen += 1
        Loop
    End Function

    Private Sub sJSetBlock(ByVal JJ As Integer, ByVal blnSen As Boolean, ByVal k As Integer, ByVal j As Integer, ByVal d As Integer, ByVal h As Integer)
        Dim p As Integer
        ' Entry k+p goes to period h+p of day d, so a block fills back-to-back periods. Periods
        ' past gintHour are skipped by sCellPut.
        For p = 0 To fBlockLen(If(blnSen, Sentaku(JJ), Sessions(JJ)), k, j) - 1
            sJPutPeriod(JJ, blnSen, k + p, d, h + p, True)
        Next
    End Sub

    '選択授業の行 r が時間番号 knum に加わるか（jFlg の"○"）
    Friend Function fJFlg(ByRef r As Define.tblCRLT, ByVal knum As Integer) As Boolean
        ' jFlg is 0-based while time numbers start at 1, so knum 1 reads jFlg(0). A missing array
        ' or an out-of-range knum counts as not taking part.
        Return r.jFlg IsNot Nothing AndAlso knum >= 1 AndAlso knum <= r.jFlg.Length AndAlso r.jFlg(knum - 1) = "○"c
    End Function

    '授業（選択授業）JJ の時間 m をクラス・教室・科目・先生の (d, h) に書き込む（bAdd=False で取り除く）
    Friend Sub sJPutPeriod(ByVal JJ As Integer, ByVal blnSen As Boolean, ByVal m As Integer, ByVal d As Integer, ByVal h As Integer, ByVal bAdd As Boolean)
        Dim w As Define.TblAllJYUGYO = If(blnSen, Sentaku(JJ), Sessions(JJ))
        Dim e As Define.tblNKJH = w.intNKJH(m)
        Dim r As Integer
        ' e is a copy, so naming the lesson here leaves intNKJH(m) itself unchanged.
        e.intNum = JJ
        ' Plain lessons use only row 0. Choices use rows 1 to intCRLTMAX and skip rows whose jFlg
        ' leaves this time number out.
        For r = If(blnSen, 1, 0) To If(blnSen, w.intCRLTMAX, 0)
            If blnSen AndAlso Not fJFlg(w.CRLT(r), e.intKnum) Then Continue For
            sCellPut(InClass2020, w.CRLT(r).intC, d, h, e, bAdd)
            sCellPut(InRoom2020, w.CRLT(r).intR, d, h, e, bAdd)
            sCellPut(InLesson2020, w.CRLT(r).intL, d, h, e, bAdd)
            sCellPut(InTeach2020, w.CRLT(r).intT, d, h, e, bAdd)
        Next
    End Sub

    '１コマの欄に１件加える（同じものがあれば加えない）か取り除く
    Private Sub sCellPut(ByVal grid() As Define.tblIn2020, ByVal n As Integer, ByVal d As Integer, ByVal h As Integer, ByVal e As Define.tblNKJH, ByVal bAdd As Boolean)
        Dim i, f As Integer
        If grid Is Nothing OrElse n <= 0 OrElse n > grid.GetUpperBound(0) Then Exit Sub
        If d < 1 OrElse d > gintDay OrElse h < 1 OrElse h > gintHour Then Exit Sub
        grid(n).Initialize()
        ' c refers to the day's own array, so the changes to c(h) below land in the grid itself.
        Dim c() As Define.tblINDH2020 = grid(n).DDHH(d)
        f = 0
        For i = 1 To c(h).IntNumZero
            ' Entries match on lesson number, time number and whether intHOPT is above 29, so a
            ' lesson and a choice with the same number stay apart.
            If c(h).IntNKJH_AR(i).intNum = e.intNum AndAlso c(h).IntNKJH_AR(i).intKnum = e.intKnum AndAlso (c(h).IntNKJH_AR(i).intHOPT > 29) = (e.intHOPT > 29) Then f = i
        Next
        If bAdd Then
            ' Slots run from 1 to the array's upper bound. A duplicate or a full cell leaves the
            ' cell as it is.
            If f > 0 OrElse c(h).IntNumZero >= c(h).IntNKJH_AR.GetUpperBound(0) Then Exit Sub
            c(h).IntNumZero += 1
            c(h).IntNKJH_AR(c(h).IntNumZero) = e
        ElseIf f > 0 Then
            ' Later entries move down one and the last slot is cleared, which keeps slots 1 to
            ' IntNumZero packed.
            For i = f To c(h).IntNumZero - 1
                c(h).IntNKJH_AR(i) = c(h).IntNKJH_AR(i + 1)
            Next
            c(h).IntNKJH_AR(c(h).IntNumZero) = New Define.tblNKJH
            c(h).IntNumZero -= 1
        End If
    End Sub

    '残りコマに１件加える。選択授業はその時間に加わる最初の行のクラス・教室・科目・先生
    Private Sub sNokoriAdd(ByVal JJ As Integer, ByVal blnSen As Boolean, ByVal k As Integer, ByVal j As Integer, ByVal knum As Integer)
        Dim w As Define.TblAllJYUGYO = If(blnSen, Sentaku(JJ), Sessions(JJ))
        Dim n, r As Integer
        If NOKORI Is Nothing Then ReDim NOKORI(1)
        n = NOKORI(0).intNum + 1
        If n > NOKORI.GetUpperBound(0) Then ReDim Preserve NOKORI(n + 10)
        NOKORI(n) = New tblNOKORI With {.intNum = JJ, .intK = knum, .intJ = fBlockLen(w, k, j), .intHOPT = w.intNKJH(k).intHOPT}
        ' Only the first row that takes part is copied. If none does, C, R, L and T stay 0.
        For r = If(blnSen, 1, 0) To If(blnSen, w.intCRLTMAX, 0)
            If blnSen AndAlso Not fJFlg(w.CRLT(r), knum) Then Continue For
            NOKORI(n).intC = w.CRLT(r).intC
            NOKORI(n).intR = w.CRLT(r).intR
            NOKORI(n).intL = w.CRLT(r).intL
            NOKORI(n).intT = w.CRLT(r).intT
            Exit For
        Next
        NOKORI(0).intNum = n
    End Sub
End Module
