Option Strict Off
Option Explicit On

Module ItteModosi
    '元に戻す（いって戻し）

    '記録１件。各バッファの要素0の Index は記録の件数
    Public Structure tblItte
        Public ItteNo As Integer '手順（ItteCount）
        Public Index As Integer  '記録した番号（0 は表全体）
        Public Data As Object    '写し
        Public Sub Initialize()
        End Sub
    End Structure

    Public gintItteFLG As Integer
    Public gintItteView As Integer
    Public ItteCount As Integer
    ''' <summary>
    ''' Each buffer keeps its records in slots 1 to the count held in slot 0's Index. ItteC1,
    ''' ItteR1, ItteL1 and ItteT1 hold the grids paired with ItteC, ItteR, ItteL and ItteT.
    ''' </summary>
    Public ItteK(), ItteO(), ItteC(), ItteC1(), ItteR(), ItteR1(), ItteL(), ItteL1(), ItteT(), ItteT1(), ItteJ(), ItteS() As tblItte
    Public ItteKMAX, ItteOMAX, ItteCMAX, ItteRMAX, ItteLMAX, ItteTMAX, ItteSMAX, ItteJMAX As Integer

    'クラス n（0 は全体）とその配置表を記録する
    Public Sub sItteC(ByVal n As Integer)
        ' Both buffers use the limit ItteCMAX, so they drop their oldest records together and stay
        ' in step.
        sItteAdd(ItteC, ItteCMAX, n, fCopyTB(Class_Renamed, n))
        sItteAdd(ItteC1, ItteCMAX, n, fCopyIn(InClass2020, n))
    End Sub
    Public Sub sItteR(ByVal n As Integer)
        sItteAdd(ItteR, ItteRMAX, n, fCopyTB(Room, n))
        sItteAdd(ItteR1, ItteRMAX, n, fCopyIn(InRoom2020, n))
    End Sub
    Public Sub sItteL(ByVal n As Integer)
        sItteAdd(ItteL, ItteLMAX, n, fCopyTB(Lesson, n))
        sItteAdd(ItteL1, ItteLMAX, n, fCopyIn(InLesson2020, n))
    End Sub
    Public Sub sItteT(ByVal n As Integer)
        sItteAdd(ItteT, ItteTMAX, n, fCopyTB(Teach, n))
        sItteAdd(ItteT1, ItteTMAX, n, fCopyIn(InTeach2020, n))
    End Sub
    '授業 n（0 は全体）を記録する
    Public Sub sItteJ(ByVal n As Integer)
        sItteAdd(ItteJ, ItteJMAX, n, fCopyJ(Sessions, n))
    End Sub
    Public Sub sItteS(ByVal n As Integer)
        sItteAdd(ItteS, ItteSMAX, n, fCopyJ(Sentaku, n))
    End Sub
    'オプション制約（科目の組・後続の指定）を記録する
    Public Sub sItteO()
        ' Cloning these Integer arrays copies their values, so later edits do not reach the
        ' record.
        sItteAdd(ItteO, ItteOMAX, 0, New Object() {gintOPTKam.Clone, gintOPTAfterCLs.Clone, gintOPTAfterTEs.Clone})
    End Sub

    Private Function fCopyTB(ByVal tb() As Define.tblClass, ByVal n As Integer) As Object
        ' A missing array or an n past its end records Nothing. An n of 0 copies every entry, slot
        ' 0 included.
        If tb Is Nothing OrElse n > tb.GetUpperBound(0) Then Return Nothing
        If n > 0 Then Return tb(n).Clones
        Return Array.ConvertAll(tb, Function(x As Define.tblClass) x.Clones)
    End Function
    Private Function fCopyIn(ByVal tb() As Define.tblIn2020, ByVal n As Integer) As Object
        If tb Is Nothing OrElse n > tb.GetUpperBound(0) Then Return Nothing
        If n > 0 Then Return tb(n).Clones
        Return Array.ConvertAll(tb, Function(x As Define.tblIn2020) x.Clones)
    End Function
    Private Function fCopyJ(ByVal tb() As Define.TblAllJYUGYO, ByVal n As Integer) As Object
        If tb Is Nothing OrElse n > tb.GetUpperBound(0) Then Return Nothing
        If n > 0 Then Return tJYUGYOClones(tb(n))
        Return Array.ConvertAll(tb, Function(x As Define.TblAllJYUGYO) tJYUGYOClones(x))
    End Function

    '今の手順で１件記録する。件数が上限に達していれば最も古いものを捨てる
    Private Sub sItteAdd(ByRef buf() As tblItte, ByVal iMax As Integer, ByVal n As Integer, ByVal data As Object)
        Dim cnt As Integer
        ' Nothing is recorded while gintItteFLG is 0 or the limit is not above 0.
        If gintItteFLG = 0 OrElse iMax <= 0 Then Exit Sub
        If buf Is Nothing Then ReDim buf(10)
        cnt = buf(0).Index
        If cnt >= iMax Then
            ' At the limit, slot 1, which is the oldest, is dropped by moving slots 2 to cnt down
            ' one. With a limit of 3, A B C become B C and the new record goes into slot 3.
            Array.Copy(buf, 2, buf, 1, cnt - 1)
            cnt -= 1
        End If
        cnt += 1
        ' Growth adds ten spare slots.
        If cnt > buf.GetUpperBound(0) Then ReDim Preserve buf(cnt + 10)
        ' Records made in the same step share one ItteNo.
        buf(cnt).ItteNo = ItteCount
        buf(cnt).Index = n
        buf(cnt).Data = data
        buf(0).Index = cnt
    End Sub
End Module
