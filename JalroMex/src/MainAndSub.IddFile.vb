Option Strict Off
Option Explicit On

Partial Module MainAndSub
    '以前の形式（.idd）の時間割データ（ideanen の subGetNewFile と同じ並び）
    '  見出し  0, 結果, 時限数, 日数, コマ数, 残り, 文字列, クラス数, 科目数, 先生数, 授業数, 選択授業数, 試行, オプション
    '          科目オプション 20組、曜日（0:月～6:日）6組、見出し文字列
    '  クラス  0番（学校の基本表）から：名前, 96文字の表, 番号, 予備, 数
    '  LDATA: 科目（予備は教室にするクラスの番号）  TDATA: 先生
    '  SDATA: 選択授業：名前, 表（"S"が置いた時間）, 番号, 連続, 回数, 組数, 組ごとにクラス・科目・先生の番号
    '  KDATA: コマ（ファイルの終わりまで）：種類, 授業番号, 連続, 誤り数, クラス, 科目, 先生, 置いた枠（1～96、0:未配置）
    'strSections の文字で表にする部分を選ぶ（H:基本 C:クラス L:科目 T:先生 S:選択授業 J:授業）。読めたら0
    Public Function subGetiddFILE(ByVal strPath As String, ByVal strSections As String) As Integer
        Dim k As Integer, i As Integer, j As Integer, r As Integer
        Dim iJIKAN, iKEKKA, ibyou, isyuk, iKMAX, iNOKORI, iCMAX, iLMAX, iTMAX, iJMAX, iSMAX, iShiko, iOption As Integer
        Dim strINPUT As String = "", strName As String = "", strOPT As String = "", strDEF As String = ""
        Dim iNum, iEXR, iCount, iTimes, iCLTMAX, iType, iErr, iC, iL, iT, iH As Integer
        Dim iYOBI(12) As Integer
        Dim iddC(0), iddL(0), iddT(0) As Integer 'ファイルでの番号（表の位置ごと）
        Dim w0 As tblClass, cos As tblCRLT

        ' The handler below catches every failure from here to FileClose, including the format
        ' check's Err.Raise and any read past the end of the file, and the function then returns
        ' 1.
        k = FreeFile()
        On Error GoTo subGetiddFILEError
        FileOpen(k, strPath, OpenMode.Input)
        Input(k, iJIKAN)
        Input(k, iKEKKA)
        Input(k, ibyou)
        Input(k, isyuk)
        Input(k, iKMAX)
        Input(k, iNOKORI)
        Input(k, strINPUT)
        Input(k, iCMAX)
        Input(k, iLMAX)
        Input(k, iTMAX)
        Input(k, iJMAX)
        Input(k, iSMAX)
        Input(k, iShiko)
        Input(k, iOption)
        ' A valid file starts with 0 and has nonzero day and hour counts. Anything else goes to
        ' the handler through Err.Raise.
        If iJIKAN <> 0 Or isyuk = 0 Or ibyou = 0 Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります")
        For i = 1 To 40
            Input(k, iNum) '科目オプションは使わない
        Next
        ' The twelve weekday codes come in pairs, so the file order is iYOBI(1), iYOBI(7),
        ' iYOBI(2), iYOBI(8) and so on.
        For i = 1 To 6
            Input(k, iYOBI(i))
            Input(k, iYOBI(i + 6))
        Next
        Input(k, strINPUT)

        '空白の表は、日数×時限数を使える表にする
        For i = 1 To 12
            ' Each of the 12 days adds 8 characters, giving the 96-character layout. With 5 days
            ' of 6 hours, days 1 to 5 are "11111100" and days 6 to 12 are "00000000". Left caps
            ' the ones at 8 when ibyou is above 8.
            If i <= isyuk Then strDEF = strDEF & Left(StrDup(ibyou, "1") & "00000000", 8) Else strDEF = strDEF & "00000000"
        Next
        If InStr(strSections, "H") Then
            gintDay = isyuk
            gintHour = ibyou
            For i = 1 To UBound(gstrDay)
                gstrDay(i) = ""
                ' Only the first isyuk days with a code from 0 to 6 get a name. The code is
                ' shifted by one because gstrYOUBI starts at Sunday while code 0 is Monday, so
                ' code 0 gives gstrYOUBI(1).
                If i <= isyuk AndAlso iYOBI(i) >= 0 AndAlso iYOBI(i) <= 6 Then gstrDay(i) = gstrYOUBI(iYOBI(i) + 1)
            Next
            For i = 1 To UBound(gstrHour)
                gstrHour(i) = ""
                If i <= ibyou Then gstrHour(i) = gstrNumNM(i) & "時限"
            Next
            ' The base table starts from strDEF. It is replaced below when record 0 of the class
            ' section carries its own table.
            gintKihon.NumberMatrix = fiIddOpt("", strDEF)
            GintFileState = 1
        End If

        If InStr(strSections, "C") Then
            gintClass = iCMAX
            gintRoom = iCMAX
            ' Record 0 survives the resize, and each array gets one element past the last record.
            w0 = Class_Renamed(0) : ReDim Class_Renamed(iCMAX + 1) : InitTbClass(Class_Renamed) : Class_Renamed(0) = w0
            w0 = Room(0) : ReDim Room(iCMAX + 1) : InitTbClass(Room) : Room(0) = w0
        End If
        ' iddC keeps each row's number as written in the file. Later class references use file
        ' numbers, and fiIddRow maps them back to rows through this array.
        ReDim iddC(iCMAX)
        If iCMAX > 0 Then
            For i = 0 To iCMAX
                ' All five fields are read even when the section is not selected, which keeps the
                ' stream aligned for the sections that follow.
                Input(k, strName) : Input(k, strOPT) : Input(k, iddC(i)) : Input(k, iEXR) : Input(k, iCount)
                If i = 0 Then
                    If InStr(strSections, "H") Then gintKihon.NumberMatrix = fiIddOpt(strOPT, strDEF)
                ElseIf InStr(strSections, "C") Then
                    'クラスごとに同じ名前の教室を１つ（subMakeClassRoom と同じ）
                    Class_Renamed(i) = tIddRec(strName, i, strOPT, strDEF)
                    Class_Renamed(i).intRoom = i
                    Class_Renamed(i).strsCHOOL = SchoolFlag
                    ' Each class gets a room with the same row and name. The room's table is then
                    ' reset to a copy of the base table instead of keeping the class's table.
                    Room(i) = Class_Renamed(i).Clones()
                    Room(i).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))
                End If
            Next
        End If

        Input(k, strINPUT)
        ' If the marker is missing, the loop stops at end of file and the next Input fails into
        ' the handler.
        While strINPUT <> "LDATA:" And EOF(k) = False
            Input(k, strINPUT)
        End While
        If InStr(strSections, "L") Then
            gintLesson = iLMAX
            w0 = Lesson(0) : ReDim Lesson(iLMAX + 1) : InitTbLesson(Lesson) : Lesson(0) = w0
        End If
        ReDim iddL(iLMAX)
        If iLMAX > 0 Then
            For i = 0 To iLMAX
                Input(k, strName) : Input(k, strOPT) : Input(k, iddL(i)) : Input(k, iEXR) : Input(k, iCount)
                If i > 0 And InStr(strSections, "L") > 0 Then
                    Lesson(i) = tIddRec(strName, i, strOPT, strDEF)
                    ' The spare field holds the file number of the class used as this subject's
                    ' room. fiIddRow turns it into a row, or 0 if no class has that number.
                    Lesson(i).intRoom = fiIddRow(iddC, iEXR)
                End If
            Next
        End If

        Input(k, strINPUT)
        While strINPUT <> "TDATA:" And EOF(k) = False
            Input(k, strINPUT)
        End While
        If InStr(strSections, "T") Then
            gintTeach = iTMAX
            w0 = Teach(0) : ReDim Teach(iTMAX + 1) : InitTbTeach(Teach) : Teach(0) = w0
        End If
        ReDim iddT(iTMAX)
        If iTMAX > 0 Then
            For i = 0 To iTMAX
                Input(k, strName) : Input(k, strOPT) : Input(k, iddT(i)) : Input(k, iEXR) : Input(k, iCount)
                If i > 0 And InStr(strSections, "T") > 0 Then Teach(i) = tIddRec(strName, i, strOPT, strDEF)
            Next
        End If

        Input(k, strINPUT)
        While strINPUT <> "SDATA:" And EOF(k) = False
            Input(k, strINPUT)
        End While
        If InStr(strSections, "S") Then
            ChoiceCount = iSMAX
            ReDim Sentaku(iSMAX + 1)
            InitTbGOUDO(Sentaku)
        End If
        If iSMAX > 0 Then
            For i = 0 To iSMAX
                Input(k, strName) : Input(k, strOPT) : Input(k, iNum) : Input(k, iCount) : Input(k, iTimes) : Input(k, iCLTMAX)
                If i > 0 And InStr(strSections, "S") > 0 Then
                    Sentaku(i).strName = strName
                    Sentaku(i).intNum = i
                    Sentaku(i).intCRLTMAX = iCLTMAX
                    '"S"のところに連続分を置く。残りの回数は未配置
                    r = 0
                    ' Runs are taken left to right from the "S" marks, at most iTimes of them, and
                    ' j is pushed past each run. With iCount 2 and marks at 9 and 10, one run is
                    ' placed at slot 9 and scanning resumes at 11.
                    For j = 1 To 96
                        If Mid(strOPT, j, 1) = "S" And r < iTimes Then
                            r = r + 1
                            Call subIddKoma(Sentaku(i), iCount, j, 30)
                            j = j + iCount - 1
                        End If
                    Next
                    ' Repetitions with no "S" run are added as unplaced pieces, with slot 0.
                    For j = r + 1 To iTimes
                        Call subIddKoma(Sentaku(i), iCount, 0, 30)
                    Next
                    ' The table is built on a copy, so marking this choice does not change
                    ' gintKihon.
                    Sentaku(i).iOPT = CType(gintKihon.NumberMatrix.Clone, Integer(,))
                    Call subiddOptSetS(Sentaku(i).iOPT, strOPT, 0)
                End If
                ' Group rows are consumed even when choices are skipped, which keeps the file
                ' position right.
                For j = 1 To iCLTMAX
                    Input(k, iC) : Input(k, iL) : Input(k, iT)
                    If i > 0 And InStr(strSections, "S") > 0 Then
                        cos.intC = fiIddRow(iddC, iC)
                        cos.intR = cos.intC
                        cos.intL = fiIddRow(iddL, iL)
                        cos.intT = fiIddRow(iddT, iT)
                        ' numMAX already counts the pieces added above, so jFlg gets one mark per
                        ' piece. For 3 pieces it is three "○" characters.
                        cos.jFlg = StrDup(Sentaku(i).numMAX, "○").ToCharArray
                        Sentaku(i).CRLT(j) = cos
                    End If
                Next
            Next
        End If

        Input(k, strINPUT)
        While strINPUT <> "KDATA:" And EOF(k) = False
            Input(k, strINPUT)
        End While
        If InStr(strSections, "J") Then
            LastSessionIndex = 0
            ReDim Sessions(1)
            InitTbJYUGYO(Sessions)
        End If
        '同じ授業番号・クラス・科目・先生のコマを１つの授業にまとめる
        If iKMAX > 0 Then
            ' Piece records run to the end of the file, eight fields each.
            Do Until EOF(k)
                Input(k, iType) : Input(k, iNum) : Input(k, iCount) : Input(k, iErr)
                Input(k, iC) : Input(k, iL) : Input(k, iT) : Input(k, iH)
                ' Pieces lacking a class, subject or teacher (file number 0) are dropped.
                If iT <> 0 And iC <> 0 And iL <> 0 And InStr(strSections, "J") > 0 Then
                    cos = New tblCRLT
                    cos.intC = fiIddRow(iddC, iC)
                    cos.intR = cos.intC
                    cos.intL = fiIddRow(iddL, iL)
                    cos.intT = fiIddRow(iddT, iT)
                    ' The search goes from the newest session backwards for one with the same file
                    ' lesson number, class, subject and teacher. When none matches, the For loop
                    ' finishes with j at 0.
                    For j = LastSessionIndex To 1 Step -1
                        If Sessions(j).intNum = iNum And Sessions(j).CRLT(0).intC = cos.intC And Sessions(j).CRLT(0).intL = cos.intL And Sessions(j).CRLT(0).intT = cos.intT Then Exit For
                    Next
                    If j = 0 Then
                        LastSessionIndex = LastSessionIndex + 1
                        ' Sessions is kept one element past the last session. That trailing
                        ' element is initialized here, so the next new session starts from an
                        ' initialized record.
                        ReDim Preserve Sessions(LastSessionIndex + 1)
                        Sessions(LastSessionIndex + 1).Initialize()
                        j = LastSessionIndex
                        Sessions(j).intNum = iNum
                        Sessions(j).CRLT(0) = cos
                    End If
                    ' Each matching piece record appends iCount pieces to the session, so a lesson
                    ' stored as several records collects them all in one session.
                    Call subIddKoma(Sessions(j), iCount, iH, 10)
                End If
            Loop
        End If
        FileClose(k)
        On Error GoTo 0

        ' The file's lesson numbers were only needed for grouping, so sessions are renumbered 1 to
        ' LastSessionIndex.
        If InStr(strSections, "J") Then
            For j = 1 To LastSessionIndex
                Sessions(j).intNum = j
            Next
        End If
        Call sJSSETALL(False)
        Return 0

subGetiddFILEError:
        ' After the message, Resume clears the error and goes to the cleanup. Tables already
        ' rebuilt before the failure keep their new contents, and the function returns 1.
        MsgBox("データファイルが読み込めません．時間割データ以外のファイルを指定したか、ファイルの内容が壊れています", MsgBoxStyle.Critical, "時間割ファイル読み込みエラー")
        Resume subGetiddFILEEnd
subGetiddFILEEnd:
        gstrDESTPATH = ""
        FileClose(k)
        Return 1
    End Function

    '96文字の表（12日×8時限）を配置可能表にする。空白なら strDEF
    Private Function fiIddOpt(ByVal strOPT As String, ByVal strDEF As String) As Integer(,)
        ' An all-blank string means no table, so strDEF is used in its place.
        Dim w As New tbl1416(True)
        If Trim(strOPT) = "" Then strOPT = strDEF
        Call subiddOptSet(w, strOPT, 0)
        Return w.iNM
    End Function

    'クラス・科目・先生の１件
    Private Function tIddRec(ByVal strName As String, ByVal i As Integer, ByVal strOPT As String, ByVal strDEF As String) As tblClass
        tIddRec = New tblClass
        tIddRec.strName = strName
        ' Both short names start as the half-width form of the name.
        tIddRec.strName1 = StrConv(strName, VbStrConv.Narrow)
        tIddRec.strName2 = tIddRec.strName1
        tIddRec.intNum = i
        tIddRec.intLEN = 1
        tIddRec.iOPT.NumberMatrix = fiIddOpt(strOPT, strDEF)
    End Function

    'ファイルでの番号 iNo の表の位置（ない番号は0）
    Private Function fiIddRow(ByVal noX() As Integer, ByVal iNo As Integer) As Integer
        ' The search starts at 1, so row 0 is never returned. With duplicate file numbers the
        ' first row wins, and an unknown number gives 0.
        For i As Integer = 1 To UBound(noX)
            If noX(i) = iNo Then Return i
        Next
        Return 0
    End Function

    '授業に iCount 時間続きのコマを足す。iSlot は置いた枠（0:未配置）、iBase は10（授業）か30（選択授業）
    '時間番号は続きの最初のコマの番号、連続は 1:最初 2:途中 3:最後
    Private Sub subIddKoma(ByRef JJ As TblAllJYUGYO, ByVal iCount As Integer, ByVal iSlot As Integer, ByVal iBase As Integer)
        Dim p As Integer, n As Integer
        ' A length below 1 is treated as a single piece.
        If iCount < 1 Then iCount = 1
        For p = 1 To iCount
            JJ.numMAX = JJ.numMAX + 1
            n = JJ.numMAX
            JJ.intNKJH(n).intKnum = n
            ' intJnum names the run's first piece. With numMAX at 4 before a 3-piece run, the
            ' pieces are 5, 6 and 7, and all get intJnum 5.
            JJ.intNKJH(n).intJnum = n - p + 1
            JJ.intNKJH(n).intHOPT = iBase
            ' A run marks its pieces iBase+1, +2 and +3 for first, middle and last. A single piece
            ' keeps iBase.
            If iCount > 1 Then JJ.intNKJH(n).intHOPT = iBase + IIf(p = 1, 1, IIf(p = iCount, 3, 2))
            If iSlot > 0 Then
                ' Slots are numbered 8 hours per day. For slot 10 and a 3-piece run, the pieces
                ' land on day 2, hours 2, 3 and 4. Hours are not wrapped into the next day.
                JJ.intDnum(n) = Int((iSlot - 1) / 8) + 1
                JJ.intHnum(n) = (iSlot - 1) Mod 8 + p
            End If
        Next
    End Sub

End Module
