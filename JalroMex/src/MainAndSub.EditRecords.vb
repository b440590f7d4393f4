' Editing routines for the class, room and teacher tables and for the session (Sessions) and
' elective (Sentaku) lists that refer to them by number. Deleting a class shifts Class_Renamed and
' InClass2020 down and then calls ReNumClass. ReNumClass, ReNumRoom and ReNumTeach each fill the
' shared TranTBL, mapping an old number to its new array index, rewrite every reference through
' it, refresh the matching open child windows and then erase TranTBL. JyugyoEditAt and
' SentakuEditAt drop or shrink list entries that match a given CRLT, while ERASE_BY_CRLT strips
' fields from all entries and clears their intDnum and intHnum. A path splitter and two
' option-string decoders sit alongside.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Splits by walking back from the end one character at a time until a directory, alternate
    ''' directory or drive separator is met, so the separator stays with the path: "C:\dir\a.txt"
    ''' gives "C:\dir\" and "a.txt". Both outputs are Optional ByRef, so a caller may take only one
    ''' of them.
    ''' </summary>
    Sub SeparatePathAndFile( _
    ByVal FullPath As String, _
    Optional ByRef strGetPath As String = "", _
    Optional ByRef strGetFile As String = "")
        '================================================
        ' int SeparatePathAndFile( _
        '   in  字列  FullPath    フルパス(ファイル名を含む)文字書字列 _
        '   out 字列  strGetPath  パス名 _
        '   out 字列  strGetFile  ファイル名（拡張子を含む） _
        ')
        '   ・機能
        '      入力された書字列から、パスとファイル名に分離する
        '   ・返り値
        '      なし
        '   ・備考
        '================================================

        '※フルパス初期設定
        strGetPath = FullPath
        ' The loop stops at two characters so a drive such as "C:" is never split; "C:a" gives
        ' "C:" and "a". If it stops there without reaching a separator, the path is taken from
        ' CurDir() with a separator added and the file is the whole trimmed FullPath, so "ab.txt"
        ' gives CurDir() plus separator and "ab.txt". Input ending in a separator gives an empty
        ' file name.
        strGetFile = ""

        '※入力文字列が２文字以下になるか、「\」または「/」または「:」に来るまで繰り返し
        While Len(strGetPath) > 2 And _
              Right(strGetPath, 1) <> gstrSEP_DIR And Right(strGetPath, 1) <> gstrSEP_DIRALT And Right(strGetPath, 1) <> gstrSEP_DRIVE

            '※ファイル名の先頭に１文字追加
            strGetFile = Right(strGetPath, 1) & strGetFile
            '※パス情報から最後の１文字を削除
            strGetPath = Left(strGetPath, Len(strGetPath) - 1)

        End While
        '※且つ、入力文字(パス)がカレントテーブルルートディレクトリ(ドライブ)でない場合
        If Right(strGetPath, 1) <> gstrSEP_DIR And _
           Right(strGetPath, 1) <> gstrSEP_DIRALT And _
           Right(strGetPath, 1) <> gstrSEP_DRIVE Then
            '※初期設定では相対パスが設定されるため、絶対パスを取得しなおす
            strGetPath = CurDir()
            '※will be like "C:\dir" not just "C:\"
            If Right(strGetPath, 1) <> gstrSEP_DIR Then strGetPath = strGetPath & gstrSEP_DIR
            '※ファイル名にはFullPathを設定する
            strGetFile = Trim(FullPath)
        End If

    End Sub

    ''' <summary>
    ''' Decodes the first 96 characters of sOPT into the 12 by 8 grid iOPT.iNM. A '0', a blank or a
    ''' position past the end of sOPT (Mid returns "") gives 0, a digit gives 1 and K gives 90; F
    ''' and S give 1 when FDflg is 0, otherwise 50 and 52. Any other character leaves the cell as it
    ''' was.
    ''' </summary>
    Public Sub subiddOptSet(ByRef iOPT As tbl1416, ByVal sOPT As String,
                            ByVal FDflg As Integer)
        Dim sa As String, sn As Integer, k As Integer, ad As Integer

        For sn = 1 To 96
            ' Eight characters per row, filled row by row: sn 1 to 8 fill row 1, and sn 10 gives k
            ' = Int(9/8)+1 = 2 and ad = 9 Mod 8 + 1 = 2. With Option Strict Off the / is floating
            ' division, so Int is what truncates.
            k = Int((sn - 1) / 8) + 1
            ad = (sn - 1) Mod 8 + 1
            sa = Mid(sOPT, sn, 1)
            Select Case sa
                Case "0", " ", ""
                    iOPT.iNM(k, ad) = 0
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    iOPT.iNM(k, ad) = 1
                Case "K"
                    iOPT.iNM(k, ad) = 90
                Case "F"
                    If FDflg = 0 Then
                        iOPT.iNM(k, ad) = 1
                    Else
                        iOPT.iNM(k, ad) = 50
                    End If
                Case "S"
                    If FDflg = 0 Then
                        iOPT.iNM(k, ad) = 1
                    Else
                        iOPT.iNM(k, ad) = 52
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Same 96-character layout as subiddOptSet, but only cells whose character is S are written;
    ''' every other cell of iOPT keeps its value, so this overlays S marks on a grid that is already
    ''' filled.
    ''' </summary>
    Public Sub subiddOptSetS(ByRef iOPT(,) As Integer, ByVal sOPT As String,
                             ByVal FDflg As Integer)
        Dim sa As String, sn As Integer, k As Integer, ad As Integer

        For sn = 1 To 96
            k = Int((sn - 1) / 8) + 1
            ad = (sn - 1) Mod 8 + 1
            sa = Mid(sOPT, sn, 1)
            Select Case sa
                Case "S"
                    If FDflg = 0 Then
                        iOPT(k, ad) = 1
                    Else
                        iOPT(k, ad) = 52
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Counts into gintKOMA every entry n of both lists whose intNKJH(n).intKnum equals intJnum. Of
    ''' those, gintNOKORI gets the session entries with intDnum(n) 0 and the elective entries with
    ''' intHnum(n) 0 whose elective has at least one CRLT.
    ''' </summary>
    Public Sub sCountKOMA()
        Try
            ' Reset first, so the early exit below still leaves both totals at 0. Any exception
            ' ends the count silently with the totals reached so far.
            gintKOMA = 0
            gintNOKORI = 0

            If LastSessionIndex = 0 And ChoiceCount = 0 Then Exit Sub

            Dim I As Integer
            Dim n As Integer

            For I = 1 To LastSessionIndex
                For n = 1 To Sessions(I).numMAX
                    If Sessions(I).intNKJH(n).intKnum = Sessions(I).intNKJH(n).intJnum Then
                        gintKOMA = gintKOMA + 1
                        If Sessions(I).intDnum(n) = 0 Then
                            gintNOKORI = gintNOKORI + 1
                        End If
                    End If
                Next
            Next

            For I = 1 To ChoiceCount
                For n = 1 To Sentaku(I).numMAX
                    If Sentaku(I).intNKJH(n).intKnum = Sentaku(I).intNKJH(n).intJnum Then
                        gintKOMA = gintKOMA + 1
                        If Sentaku(I).intHnum(n) = 0 Then
                            If Sentaku(I).intCRLTMAX > 0 Then
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    End If
                Next
            Next

        Catch ex As Exception

        End Try
    End Sub

    '----------------------------------------------------
    ' するク　ラス カットする
    '----------------------------------------------------
    Public Function CopyClass(ByVal RemoveSJ As Boolean) As Boolean

        '-------------------------------------------------------------
        MdiParentForm.Instance.popCPASTE.Enabled = True

        popClass = Class_Renamed(popCINDEX).Clones
        popInClass = InClass2020(popCINDEX).Clones


        MdiParentForm.Instance.popCCUT.Enabled = True
        MdiParentForm.Instance.popCINS.Text = "挿入"
        ' cutCFLG 1 together with the menu text 挿入 marks a held entry; DELClass sets them back to
        ' 0 and 新規挿入.
        cutCFLG = 1
        If RemoveSJ Then
        End If

    End Function

    '----------------------------------------------------------
    ' するク　ラス クラスの１行を削除する
    '----------------------------------------------------------
    Public Sub DELClass()
        Dim n As Integer

        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        ' Deleting any row but the last shifts rows popCINDEX+1 to gintClass down by one, e.g.
        ' gintClass 5 and popCINDEX 2 move rows 3 to 5 into 2 to 4. sItteC runs on each slot
        ' before it is overwritten and on the vacated last slot. The last picture box is hidden in
        ' both branches because the count drops by one.
        If popCINDEX < gintClass Then
            frmClassA.Instance.Picture1(gintClass).Visible = False
            For n = popCINDEX + 1 To gintClass
                sItteC(n - 1)
                Class_Renamed(n - 1) = Class_Renamed(n).Clones
                InClass2020(n - 1) = InClass2020(n).Clones

            Next
            sItteC(gintClass)
            gintClass = gintClass - 1
        Else
            frmClassA.Instance.Picture1(gintClass).Visible = False
            sItteC(gintClass)
            gintClass = gintClass - 1
        End If

        MdiParentForm.Instance.popCCUT.Enabled = True
        MdiParentForm.Instance.popCINS.Text = "新規挿入"
        cutCFLG = 0
        ' If the current point now lies past the shortened table, the form's Command3 handler runs
        ' as if _Command3_1 were clicked.
        If gcurPoint > gintClass Then
            frmClassA.Instance.Command3_Click(frmClassA.Instance._Command3_1, New EventArgs)
        End If
        ' Must follow the shift: rows still carry their old intNum, so ReNumClass maps old numbers
        ' to new positions, and references to the deleted class's number become 0.
        ReNumClass(False)

        sfrmPaintALL()
        updateCJAJS()
    End Sub

    '----------------------------------------------------
    ' 選択講座からのクラス情報をすべて消し込む
    ' すでに選択講座情報から自動的に消えている場合
    '+PAT しているため
    '----------------------------------------------------
    Public Sub SentakuEditAt(ByVal CRLT As tblCRLT)
        ' A list copy of the whole array, slot 0 included, lets entries be removed while
        ' Sentaku(i) still reads the original array; Sentaku is replaced only after the loop.
        Dim SenList As New List(Of TblAllJYUGYO)(Sentaku)
        Dim i As Integer
        Dim idx As Integer
        Dim ret As SByte

        ' The For bound is read once, so decrementing ChoiceCount inside the loop does not shorten
        ' this pass.
        For i = 1 To ChoiceCount
            ' Positions in SenList move as entries are removed, so each entry is found again by
            ' IndexOf rather than used at i.
            idx = SenList.IndexOf(Sentaku(i))

            ' RemoveCRLT result: -2 skips the entry, -1 re-initialises it in place, 0 removes it
            ' and lowers ChoiceCount, and a positive value keeps it after calling sItteS.
            ret = SenList(idx).RemoveCRLT(CRLT)
            If ret = -2 Then
                Continue For
            End If

            If ret = -1 Then
                Sentaku(i).Initialize()
            ElseIf ret = 0 Then
                sItteS(i)
                SenList.Remove(Sentaku(i))
                ChoiceCount -= 1
            ElseIf ret > 0 Then
                sItteS(i)
            End If
        Next
        Sentaku = SenList.ToArray
        AI2020.AllSJ_PrepareAI()
    End Sub

    '----------------------------------------------------
    ' 授業情報欄からのクラス情報をすべて消し込む
    '----------------------------------------------------
    Public Sub JyugyoEditAt(ByVal CRLT As tblCRLT)
        ' ArrayList copy, so matching sessions can be removed while the loop reads the original
        ' Sessions; the result is converted back to a typed array at the end.
        Dim JunList As New ArrayList(Sessions)
        Dim i, j As Integer


        If LastSessionIndex > 0 Then
            sItteJ(0)
        End If

        ' The bound is fixed at entry, so decrementing LastSessionIndex does not end the loop
        ' early.
        For i = 1 To LastSessionIndex
            j = JunList.IndexOf(Sessions(i))
            ' A session is kept only when each of its C, L, R and T in CRLT(0) is 0 or differs
            ' from CRLT. One nonzero matching field removes it, e.g. a session with intC 3 is
            ' removed for CRLT.intC 3 whatever its other fields are.
            If Sessions(i).CRLT(0).intC = 0 OrElse Sessions(i).CRLT(0).intC <> CRLT.intC Then
                If Sessions(i).CRLT(0).intL = 0 OrElse Sessions(i).CRLT(0).intL <> CRLT.intL Then
                    If Sessions(i).CRLT(0).intR = 0 OrElse Sessions(i).CRLT(0).intR <> CRLT.intR Then
                        If Sessions(i).CRLT(0).intT = 0 OrElse Sessions(i).CRLT(0).intT <> CRLT.intT Then
                            Continue For
                        End If
                    End If
                End If
            End If
            JunList.RemoveAt(j)
            LastSessionIndex -= 1
        Next

        Sessions = DirectCast(JunList.ToArray(GetType(TblAllJYUGYO)), TblAllJYUGYO())

    End Sub

    ''' <summary>
    ''' TranTBL(old intNum) gets the new index, and references in Sessions, Sentaku, Teach and open
    ''' frmClassS windows are rewritten through it. gintDAME is set to 1 for the duration and its
    ''' previous value restored afterwards.
    ''' </summary>
    Public Sub ReNumClass(Optional ByVal forbidsetall As Boolean = False)
        Dim I As Integer
        Dim N As Integer
        Dim bak As Integer

        bak = gintDAME
        gintDAME = 1

        ' The sItte* calls with index 0 run only when BackFLG is 0, and before any number changes.
        If BackFLG = 0 Then
            sItteC(0)
            If LastSessionIndex > 0 Then
                sItteJ(0)
            End If
            If ChoiceCount > 0 Then
                sItteS(0)
            End If
            If gintTeach > 0 Then
                sItteT(0)
            End If
        End If

        ' Sized gintClass+1 so the old numbers left after one deletion, reaching one above the new
        ' count, fit without growing. ReDim zero-fills, so a number that no class holds maps to 0.
        ' Example: intNum 1, 3, 4 give TranTBL(1)=1, (3)=2, (4)=3 and (2)=0, and intNum becomes 1,
        ' 2, 3.
        ReDim TranTBL(gintClass + 1)
        For I = 1 To gintClass
            If Class_Renamed(I).intNum > gintClass + 1 Then
                ' Grown with Preserve so entries already filled are kept.
                ReDim Preserve TranTBL(Class_Renamed(I).intNum + 1)
            End If
            TranTBL(Class_Renamed(I).intNum) = I
            Class_Renamed(I).intNum = I
        Next

        If LastSessionIndex > 0 Then

            For I = 1 To LastSessionIndex
                ' Sessions are rewritten through CRLT(0) only; electives through CRLT(1) to
                ' intCRLTMAX.
                Sessions(I).CRLT(0).intC = TranTBL(Sessions(I).CRLT(0).intC)
            Next

        End If

        If ChoiceCount > 0 Then

            For I = 1 To ChoiceCount
                For N = 1 To Sentaku(I).intCRLTMAX
                    Sentaku(I).CRLT(N).intC = TranTBL(Sentaku(I).CRLT(N).intC)
                Next
            Next

        End If

        If gintTeach > 0 Then

            For I = 1 To gintTeach
                ' A number past the table is reset to 0 first so the lookup index stays within
                ' it. An old number of a class that moved up is looked up like the others.
                If Teach(I).intRoom > UBound(TranTBL) Then
                    sItteT(I)
                    Teach(I).intRoom = 0
                End If
                Teach(I).intRoom = TranTBL(Teach(I).intRoom)
            Next

        End If

        ' Late-bound access, allowed by Option Strict Off: each open frmClassS has the class
        ' number in its label remapped the same way and is repainted.
        For Each W As Object In MdiParentForm.Instance.MdiChildren
            If "frmClassS" = W.Name Then
                W.lblClass.Text = CStr(TranTBL(CInt(Val(W.lblClass.Text))))
                W.frmClassS_Paint(W)
            End If
        Next

        Erase TranTBL
        gintDAME = bak
        ' sJSSETALL(True) runs twice unless the caller passes forbidsetall True.
        If forbidsetall = False Then
            sJSSETALL(True)
            sJSSETALL(True)
        End If

    End Sub

    ''' <summary>
    ''' Same scheme as ReNumClass for rooms: Sessions and Sentaku CRLT intR, Class_Renamed and
    ''' Lesson intRoom, and open frmRoomS labels are all rewritten through TranTBL.
    ''' </summary>
    Public Sub ReNumRoom(Optional ByVal forbidsetall As Boolean = False)
        Dim I As Integer
        Dim N As Integer
        Dim bak As Integer

        bak = gintDAME
        gintDAME = 1

        If BackFLG = 0 Then
            sItteR(0)
            If gintClass > 0 Then
                sItteC(0)
            End If
            If gintLesson > 0 Then
                sItteL(0)
            End If
            If LastSessionIndex > 0 Then
                sItteJ(0)
            End If
            If ChoiceCount > 0 Then
                sItteS(0)
            End If
        End If

        ReDim TranTBL(gintRoom + 1)
        For I = 1 To gintRoom
            If Room(I).intNum > gintRoom + 1 Then
                ReDim Preserve TranTBL(Room(I).intNum + 1)
            End If
            TranTBL(Room(I).intNum) = I
            Room(I).intNum = I
        Next

        If LastSessionIndex > 0 Then

            For I = 1 To LastSessionIndex
                Sessions(I).CRLT(0).intR = TranTBL(Sessions(I).CRLT(0).intR)
            Next

        End If

        If ChoiceCount > 0 Then

            For I = 1 To ChoiceCount
                For N = 1 To Sentaku(I).intCRLTMAX
                    Sentaku(I).CRLT(N).intR = TranTBL(Sentaku(I).CRLT(N).intR)
                Next
            Next

        End If

        If gintClass > 0 Then

            For I = 1 To gintClass
                ' Rooms past TranTBL are cleared instead of looked up, which keeps the index
                ' within it.
                If Class_Renamed(I).intRoom > UBound(TranTBL) Then
                    Class_Renamed(I).intRoom = 0
                Else
                    Class_Renamed(I).intRoom = TranTBL(Class_Renamed(I).intRoom)
                End If
            Next

        End If

        If gintLesson > 0 Then

            For I = 1 To gintLesson
                ' As for classes, a room number past the table becomes 0.
                If Lesson(I).intRoom > UBound(TranTBL) Then
                    Lesson(I).intRoom = 0
                Else
                    Lesson(I).intRoom = TranTBL(Lesson(I).intRoom)
                End If
            Next

        End If

        For Each W As Object In MdiParentForm.Instance.MdiChildren
            If "frmRoomS" = W.Name Then
                ' The label is remapped, then the window's double-click handler is called directly
                ' with an empty EventArgs.
                W.lblRoom.Text = CStr(TranTBL(CInt(Val(W.lblRoom.Text))))
                W.frmRoomS_DoubleClick(W, New EventArgs)
            End If
        Next
        Erase TranTBL
        gintDAME = bak
        If forbidsetall = False Then
            sJSSETALL(True)
            sJSSETALL(True)
        End If
    End Sub

    ''' <summary>
    ''' Teacher version of the renumbering. Unlike ReNumClass and ReNumRoom it has no forbidsetall
    ''' switch, so sJSSETALL always runs twice at the end.
    ''' </summary>
    Public Sub ReNumTeach()
        Dim I As Integer
        Dim N As Integer
        Dim bak As Integer

        bak = gintDAME
        gintDAME = 1

        If BackFLG = 0 Then
            sItteT(0)
            If LastSessionIndex > 0 Then
                sItteJ(0)
            End If
            If ChoiceCount > 0 Then
                sItteS(0)
            End If
        End If

        ReDim TranTBL(gintTeach + 1)
        For I = 1 To gintTeach
            If Teach(I).intNum > gintTeach + 1 Then
                ReDim Preserve TranTBL(Teach(I).intNum + 1)
            End If
            TranTBL(Teach(I).intNum) = I
            Teach(I).intNum = I
        Next

        If LastSessionIndex > 0 Then

            For I = 1 To LastSessionIndex
                Sessions(I).CRLT(0).intT = TranTBL(Sessions(I).CRLT(0).intT)
            Next

        End If

        If ChoiceCount > 0 Then

            For I = 1 To ChoiceCount
                For N = 1 To Sentaku(I).intCRLTMAX
                    Sentaku(I).CRLT(N).intT = TranTBL(Sentaku(I).CRLT(N).intT)
                Next
            Next

        End If

        For Each W As Object In MdiParentForm.Instance.MdiChildren
            If "frmTeachS" = W.Name Then
                W.LblTeach.Text = CStr(TranTBL(CInt(Val(W.LblTeach.Text))))
                W.frmTeachS_DoubleClick(W, New EventArgs)
            End If
        Next

        Erase TranTBL
        gintDAME = bak
        sJSSETALL(True)
        sJSSETALL(True)
    End Sub

    ''' <summary>
    ''' CInt(Not False) is -1, so a False flag gives a cos field of 1, and CInt(Not True) is 0, so a
    ''' True flag gives 0; e.g. only CReplace True gives intC 0 and intR, intL and intT 1.
    ''' </summary>
    Public Sub ERASE_BY_CRLT(
            ByVal CReplace As Boolean, ByVal RReplace As Boolean, ByVal LReplace As Boolean, ByVal TReplace As Boolean)
        Dim cos As New tblCRLT
        cos.intC = Math.Abs(CInt(Not CReplace))
        cos.intR = Math.Abs(CInt(Not RReplace))
        cos.intL = Math.Abs(CInt(Not LReplace))
        cos.intT = Math.Abs(CInt(Not TReplace))

        ' ConvertAll covers the whole arrays, including slot 0 and any slots past ChoiceCount or
        ' LastSessionIndex, and its results replace them.
        Sentaku = Array.ConvertAll(Sentaku, Function(f As TblAllJYUGYO) f.RemoveCRLTIncludePAT(cos))
        Sessions = Array.ConvertAll(Sessions, Function(f As TblAllJYUGYO) f.RemoveCRLTIncludePAT(cos))
        AIgogo.NOKORI = Array.ConvertAll(AIgogo.NOKORI, Function(f As AIgogo.tblNOKORI) f.RemoveCRLT(cos))

        ' After stripping, intDnum and intHnum of entries 1 to numMAX are cleared for every
        ' session.
        If LastSessionIndex > 0 Then
            For i = 1 To LastSessionIndex
                If Sessions(i).numMAX = 0 Then Continue For
                For i1 = 1 To Sessions(i).numMAX
                    Sessions(i).intDnum(i1) = 0
                    Sessions(i).intHnum(i1) = 0
                Next
            Next
        End If
        ' Electives are cleared only when they still have at least one CRLT.
        If ChoiceCount > 0 Then
            For i = 1 To ChoiceCount
                If Sentaku(i).intCRLTMAX > 0 Then
                    For i1 = 1 To Sentaku(i).numMAX
                        Sentaku(i).intDnum(i1) = 0
                        Sentaku(i).intHnum(i1) = 0
                    Next
                End If
            Next
        End If

    End Sub

End Module
