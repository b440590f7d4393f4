Option Strict Off
Option Explicit On
Module basIdeFileJ
    '時間割データ（.ide/.idex、JalroMex の funPutIdeFile が書く形式）を作業用の表に読み込む
    '  クラス・科目・先生は1番から（0番のクラスの表は学校の基本表）、コマは授業の続きごとに１件
    '  表は12日×8時限＝96文字（"1":置ける "0":置けない、選択授業は置いた時間が"S"）。読めたら0

    '読んでいる授業・選択授業の１件：名前、組（0番から）、コマ（時間番号・続きの番号・曜日・時限）
    Private strJName As String
    ''' <summary>
    ''' subGetIdeJYUGYO fills these for one record, and FunGetIdeFileJ reads them right after; each
    ''' record reallocates them.
    ''' </summary>
    Private iJMAX, iJCLT As Short
    ''' <summary>
    ''' iC, iL and iT run 0..iJCLT, while iK, iJ, iD and iH run 1..iJMAX.
    ''' </summary>
    Private iC(), iL(), iT(), iK(), iJ(), iD(), iH() As Short

    Public Function FunGetIdeFileJ(ByVal strPath As String) As Short
        Dim k As Short, i As Short, j As Short, n As Short, r As Short
        Dim strIN As String = ""
        ' FreeFile gives an unused file number, which both the normal end and the Catch close.
        k = FreeFile()
        Try
            FileOpen(k, strPath, OpenMode.Input)
            Input(k, strIN)
            ' Each Err.Raise and each read error lands in the Catch below, which returns 1.
            If strIN <> "IDEX" Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります")
            Input(k, strIN) 'GintFileState
            Input(k, gintDMAX)
            Input(k, gintHMAX)
            Input(k, gintCMAX)
            ' The room count goes into the local n and is used only to skip the RDATA section.
            Input(k, n) '教室数
            Input(k, gintLMAX)
            Input(k, gintTMAX)
            Input(k, gintJMAX)
            Input(k, gintSMAX)
            Input(k, strIN)
            ' fstrIdeOpt reads gintDMAX and gintHMAX, so this call must come after they are read.
            ClassCLTR(0).strOPT = fstrIdeOpt(strIN).ToCharArray
            ' Days past the 12th are read and dropped. A name that does not start with one of the
            ' seven characters gives -1: an empty name becomes "・", InStr returns 0, and -1
            ' results. For example, 火 gives 1.
            For i = 1 To gintDMAX
                Input(k, strIN)
                '曜日名の頭の字で曜日（0:月～6:日、ほかは決めた時間割）
                If i <= 12 Then gintYOBI(i) = InStr("月火水木金土日", Left(strIN & "・", 1)) - 1
            Next
            ' Hour names are read only to move past them.
            For i = 1 To gintHMAX
                Input(k, strIN)
            Next

            subGetIdeCLTR(k, "CDATA:", ClassCLTR, gintCMAX, gintCNumMAX)
            ' Passing Nothing makes subGetIdeCLTR read the room records without storing them, and
            ' the literal 0 keeps any count from being written back.
            subGetIdeCLTR(k, "RDATA:", Nothing, n, 0)
            subGetIdeCLTR(k, "LDATA:", LessonCLTR, gintLMAX, gintLNumMAX)
            subGetIdeCLTR(k, "TDATA:", TeachCLTR, gintTMAX, gintTNumMAX)

            '授業：続きの最初のコマごとにコマ１件（枠は 1～96、0:未配置）
            Input(k, strIN)
            If strIN <> "JDATA:" Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります")
            ' KOMA restarts from 1, but gintNOKORI is only added to here, never reset, so it keeps
            ' whatever value it had on entry.
            gintKMAX = 0
            ' Record 0 is read to keep the file position, but the i > 0 test keeps it from adding
            ' any koma.
            For i = 0 To gintJMAX
                subGetIdeJYUGYO(k)
                For j = 1 To iJMAX
                    ' A koma is made where iK equals iJ, and its intCount is the number of slots
                    ' sharing that iJ. Its slot is (day-1)*8 + hour, so day 3 hour 4 gives 20; a
                    ' day of 0 leaves intHnum at 0 and adds 1 to gintNOKORI.
                    If i > 0 And iK(j) = iJ(j) Then
                        gintKMAX = gintKMAX + 1
                        ReDim Preserve KOMA(gintKMAX)
                        KOMA(gintKMAX).intNum = i
                        KOMA(gintKMAX).intCount = fiIdeCount(j)
                        ' Class, lesson and teacher are always taken from group 0.
                        KOMA(gintKMAX).intCnum = iC(0)
                        KOMA(gintKMAX).intLnum = iL(0)
                        KOMA(gintKMAX).intTnum = iT(0)
                        If iD(j) > 0 Then KOMA(gintKMAX).intHnum = (iD(j) - 1) * 8 + iH(j) Else gintNOKORI = gintNOKORI + 1
                    End If
                Next
            Next

            '選択授業：置いた続きは表で"S"、その最初の枠を intHnum に
            Input(k, strIN)
            If strIN <> "SDATA:" Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります")
            ' Only i > 0 writes Sentakuidd; when the loop completes, gintSNumMAX equals gintSMAX.
            For i = 0 To gintSMAX
                subGetIdeJYUGYO(k)
                If i > 0 Then
                    With Sentakuidd(i)
                        .strName = strJName
                        .intNum = i
                        .intCLTMAX = iJCLT
                        .intCount = 1
                        ' The table starts as all "0", and each placed run writes intCount "S"
                        ' characters from its first slot: slot 20 with count 2 sets positions 20
                        ' and 21. intTimes is added to, not set, so it builds on the value
                        ' Sentakuidd(i) already held.
                        strIN = StrDup(96, "0")
                        For j = 1 To iJMAX
                            If iK(j) = iJ(j) Then
                                ' .intCount is overwritten per run, so after the loop it holds the
                                ' count of the last matching run.
                                .intCount = fiIdeCount(j)
                                .intTimes = .intTimes + 1
                                If iD(j) > 0 Then
                                    r = r + 1
                                    .intHnum(r) = (iD(j) - 1) * 8 + iH(j)
                                    Mid(strIN, .intHnum(r), .intCount) = StrDup(.intCount, "S")
                                End If
                            End If
                        Next
                        .strOPT = strIN.ToCharArray
                        ' Groups 1..iJCLT are copied; group 0 is read but not stored for elective
                        ' records.
                        For j = 1 To iJCLT
                            .intCnum(j) = iC(j)
                            .intLnum(j) = iL(j)
                            .intTnum(j) = iT(j)
                        Next
                        ' r restarts at 0 so the next record numbers its intHnum entries from 1.
                        r = 0
                    End With
                    gintSNumMAX = i
                End If
            Next
        Catch ex As Exception
            ' Tables filled before the error keep their new values; only the file, frmMsg and
            ' gstrDESTPATH are reset before returning 1.
            FileClose(k)
            frmMsg.Hide()
            MsgBox("データファイルが読み込めません．時間割データ以外のファイルを指定したか、ファイルの内容が壊れています", MsgBoxStyle.Critical, "時間割ファイル読み込みエラー")
            gstrDESTPATH = ""
            Return 1
        End Try
        FileClose(k)
        Return 0
    End Function

    'クラス・教室・科目・先生の節（１件29項目）。tb が Nothing なら読み飛ばす
    Private Sub subGetIdeCLTR(ByVal k As Short, ByVal strMark As String, ByRef tb() As tblCLTRidd, ByVal n As Short, ByRef iNumMAX As Short)
        ' w(0) is unused, and of the 29 fields only 1, 5 and 15 are kept.
        Dim strIN As String = "", i As Short, f As Short, w(29) As String
        Input(k, strIN)
        If strIN <> strMark Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります")
        For i = 0 To n
            For f = 1 To 29
                Input(k, w(f))
            Next
            ' Record 0 is read but never stored; when tb is given, iNumMAX ends at n.
            If tb IsNot Nothing And i > 0 Then
                tb(i).strName = w(1)
                tb(i).intNum = i
                tb(i).intEXR = Val(w(5)) '教室（科目では教室にするクラス）
                tb(i).strOPT = fstrIdeOpt(w(15)).ToCharArray
                iNumMAX = i
            End If
        Next
    End Sub

    '授業・選択授業の１件を読む
    Private Sub subGetIdeJYUGYO(ByVal k As Short)
        Dim strIN As String = "", j As Short, x As Short
        ' Values read into strIN or x are discarded. The read order defines the record layout, so
        ' it has to stay in step with the file format.
        Input(k, strJName) : Input(k, strIN) : Input(k, strIN) : Input(k, x) : Input(k, iJMAX) : Input(k, iJCLT)
        Input(k, strIN) : Input(k, strIN)
        ' The arrays are reallocated for each record, so values from the previous record are gone.
        ReDim iC(iJCLT), iL(iJCLT), iT(iJCLT), iK(iJMAX), iJ(iJMAX), iD(iJMAX), iH(iJMAX)
        For j = 0 To iJCLT
            Input(k, iC(j)) : Input(k, x) : Input(k, iL(j)) : Input(k, iT(j)) : Input(k, x) : Input(k, strIN)
        Next
        For j = 1 To iJMAX
            Input(k, x) : Input(k, iK(j)) : Input(k, iJ(j)) : Input(k, x) : Input(k, iD(j)) : Input(k, iH(j))
        Next
    End Sub

    '続きの番号が j のコマと同じコマの数
    Private Function fiIdeCount(ByVal j As Short) As Short
        ' The count includes j itself, so the result is at least 1.
        For m As Short = 1 To iJMAX
            If iJ(m) = iJ(j) Then fiIdeCount = fiIdeCount + 1
        Next
    End Function

    'fstriNMComp の文字列（日ごとに (時限数+1)×2桁と"-"）を96文字の表にする。値が1以上なら"1"
    Private Function fstrIdeOpt(ByVal strNM As String) As String
        ' Each source day takes w = (gintHMAX+1)*2 + 1 characters, and day d hour h is the two
        ' digits at d*w + h*2 + 1. With 6 hours, w is 15, and day 1 hour 1 reads characters 18 and
        ' 19.
        Dim d As Short, h As Short, w As Short = (gintHMAX + 1) * 2 + 1
        fstrIdeOpt = ""
        For d = 1 To 12
            For h = 1 To 8
                ' Cells beyond gintDMAX or gintHMAX are "0", so the result is 96 characters, 8 per
                ' day, matching the (day-1)*8 + hour slot numbers used above.
                fstrIdeOpt = fstrIdeOpt & IIf(d <= gintDMAX AndAlso h <= gintHMAX AndAlso Val(Mid(strNM, d * w + h * 2 + 1, 2)) > 0, "1", "0")
            Next
        Next
    End Function
End Module
