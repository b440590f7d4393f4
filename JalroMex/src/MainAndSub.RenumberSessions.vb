' Renumbers Sessions, Sentaku and Lesson entries so that each one's intNum equals its array index,
' then rewrites every stored reference to the old numbers. Each renumber routine fills the shared
' TranTBL with old-number-to-new-index pairs and uses it to rewrite references, then erases
' TranTBL. ReNumJyugyo and ReNumSJyugyo walk the day-by-hour cells of classes, rooms, lessons and
' teachers, while ReNumLesson walks CRLT fields, option tables and open frmLessonS forms. Around
' that work gintDAME is saved, forced to 1 and restored, sItte routines run first when BackFLG is
' 0, and sJSSETALL(True) is called twice at the end. fsMTrim strips spaces, and subiCTNSet with
' subiCTNINC reads a cell's entries into CC/RR/LL/TT/JJ/SS outputs and keeps a most-recent-first
' list of up to eight numbers.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Renumbers Sessions 1..LastSessionIndex to their own index and remaps every session reference
    ''' (entries with intHOPT below 29) in the timetable cells, dropping references whose old number
    ''' matches no session.
    ''' </summary>
    Public Sub ReNumJyugyo()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim j2 As Integer
        ' Per-cell scratch list: slot 0 counts kept entries and slots 1 to 10 hold their indices
        ' in IntNKJH_AR, so at most 10 entries per cell survive the compaction.
        Dim NKJH_JJ(20) As Integer
        Dim intMaxNum As Integer
        Dim nzero As Integer
        Dim RsvDAME As Integer
        ' gintDAME is held at 1 for the whole renumbering and put back only after TranTBL is
        ' erased, just before sJSSETALL runs.
        RsvDAME = gintDAME
        gintDAME = 1
        ' sItteJ runs only when BackFLG is 0, and before any number is changed.
        If BackFLG = 0 Then
            sItteJ(0)
        End If

        ' TranTBL is indexed by old number and holds the new index; its bound starts one past
        ' LastSessionIndex and grows whenever an old number exceeds it. Example: three sessions
        ' numbered 5, 2, 9 give TranTBL(5)=1, TranTBL(2)=2, TranTBL(9)=3, with the bound going 4,
        ' 6, 10 and every other slot left 0.
        ReDim TranTBL(LastSessionIndex + 1)
        intMaxNum = LastSessionIndex + 1
        For j = 1 To LastSessionIndex
            If Sessions(j).intNum > intMaxNum Then
                intMaxNum = Sessions(j).intNum
                ReDim Preserve TranTBL(intMaxNum + 1)
            End If
            ' If two sessions share an old number, the later index overwrites the earlier, so all
            ' references to that number go to the later session.
            TranTBL(Sessions(j).intNum) = j
            Sessions(j).intNum = j
        Next j
        ' Every day 1..gintDay and hour 1..gintHour is visited, and each cell DDHH(i)(k) is
        ' processed for classes, rooms, lessons and teachers in turn.
        For i = 1 To gintDay
            For k = 1 To gintHour

                '年次
                For j = 1 To gintClass
                    ' The count in slot 0 must restart at zero for every cell.
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InClass2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InClass2020(j).DDHH(i)(k).IntNumZero
                            ' Only entries with intHOPT below 29 point into Sessions; the rest
                            ' keep their numbers here and are remapped by ReNumSJyugyo.
                            If InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT < 29 Then
                                ' A number past TranTBL, which also covers old numbers above
                                ' LastSessionIndex, is cleared instead of looked up. It is then
                                ' dropped by the compaction below.
                                If InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum <= UBound(TranTBL) Then
                                    InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                                Else
                                    InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = 0
                                End If
                            End If
                            ' Any entry whose number is still positive after this step is kept,
                            ' including entries that were not remapped here.
                            If InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                ' A True comparison is -1 in VB, so subtracting it adds 1 while
                                ' the count is below 10; once the count reaches 10 it stops
                                ' growing and each further kept index overwrites slot 10.
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2

                        ' Compaction copies kept entries forward into positions 1..count.
                        ' Collected indices rise and each is at least its new position, so no
                        ' source is overwritten before it is read. Example: numbers 3, 0, 5, 2
                        ' give count 3 with indices 1, 3, 4, and positions 1 to 3 receive entries
                        ' 1, 3 and 4.
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j

                '教室

                For j = 1 To gintRoom
                    ' Room cells get the same remap, bounds check and compaction as class cells.
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InRoom2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InRoom2020(j).DDHH(i)(k).IntNumZero
                            If InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT < 29 Then
                                If InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum <= UBound(TranTBL) Then
                                    InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                                Else
                                    InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = 0
                                End If
                            End If
                            If InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
                'テキスト

                For j = 1 To gintLesson
                    ' Lesson cells get the same remap, bounds check and compaction as class cells.
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InLesson2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InLesson2020(j).DDHH(i)(k).IntNumZero
                            If InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT < 29 Then
                                If InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum <= UBound(TranTBL) Then
                                    InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                                Else
                                    InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = 0
                                End If
                            End If
                            If InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
                'In2ソート
                For j = 1 To gintTeach
                    ' Teacher cells get the same remap, bounds check and compaction as class
                    ' cells.
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InTeach2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InTeach2020(j).DDHH(i)(k).IntNumZero
                            If InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT < 29 Then
                                If InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum <= UBound(TranTBL) Then
                                    InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                                Else
                                    InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = 0
                                End If
                            End If
                            If InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
            Next k
        Next i

        ' TranTBL lives only between its ReDim and this Erase; ReNumSJyugyo and ReNumLesson
        ' rebuild it from scratch.
        Erase TranTBL

        ' Restored before sJSSETALL runs, so those calls see the caller's gintDAME value.
        gintDAME = RsvDAME
        sJSSETALL(True)
        sJSSETALL(True)

    End Sub
    ''' <summary>
    ''' Same renumber-and-compact pass as ReNumJyugyo, applied to Sentaku 1..BintSjyugyo and to cell
    ''' entries with intHOPT above 29; BintSjyugyo is only read.
    ''' </summary>
    Public Sub ReNumSJyugyo(ByRef BintSjyugyo As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim j2 As Integer
        Dim NKJH_JJ(20) As Integer
        Dim intMaxNum As Integer
        Dim nzero As Integer
        Dim RsvDAME As Integer
        RsvDAME = gintDAME
        gintDAME = 1
        If BackFLG = 0 Then
            sItteS(0)
        End If

        ' Bounds start at BintSjyugyo + 1 and grow to one past the largest old Sentaku number met.
        ' Example: BintSjyugyo 2 with old numbers 7 and 1 gives bounds 0 to 8, TranTBL(7)=1 and
        ' TranTBL(1)=2.
        ReDim TranTBL(BintSjyugyo + 1)

        intMaxNum = BintSjyugyo + 1
        For j = 1 To BintSjyugyo
            If Sentaku(j).intNum > intMaxNum Then
                intMaxNum = Sentaku(j).intNum
                ReDim Preserve TranTBL(intMaxNum + 1)
            End If
            TranTBL(Sentaku(j).intNum) = j
            Sentaku(j).intNum = j
        Next j

        For i = 1 To gintDay
            For k = 1 To gintHour

                '年次
                For j = 1 To gintClass
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InClass2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InClass2020(j).DDHH(i)(k).IntNumZero
                            ' Unlike ReNumJyugyo there is no bounds check, so each intNum on an
                            ' entry above 29 must lie within TranTBL's bounds or the lookup
                            ' throws; an old number with no Sentaku entry maps to 0 and is dropped
                            ' by the compaction.
                            If InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT > 29 Then
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                            End If
                            If InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                ' The count is capped at 10 in the same way as in ReNumJyugyo.
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2

                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InClass2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InClass2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j

                '教室

                For j = 1 To gintRoom
                    ' Room, lesson and teacher cells repeat the unchecked lookup and the
                    ' compaction used for class cells.
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InRoom2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InRoom2020(j).DDHH(i)(k).IntNumZero
                            If InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT > 29 Then
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                            End If
                            If InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InRoom2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InRoom2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
                'テキスト

                For j = 1 To gintLesson
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InLesson2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InLesson2020(j).DDHH(i)(k).IntNumZero
                            If InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT > 29 Then
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                            End If
                            If InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InLesson2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InLesson2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
                'In2ソート
                For j = 1 To gintTeach
                    Array.Clear(NKJH_JJ, 0, NKJH_JJ.Length)

                    If InTeach2020(j).DDHH(i)(k).IntNumZero > 0 Then

                        For j2 = 1 To InTeach2020(j).DDHH(i)(k).IntNumZero
                            If InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT > 29 Then
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = TranTBL(InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum)
                            End If
                            If InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum > 0 Then
                                NKJH_JJ(0) = NKJH_JJ(0) - (NKJH_JJ(0) < 10)
                                NKJH_JJ(NKJH_JJ(0)) = j2
                            End If
                        Next j2
                        If NKJH_JJ(0) > 0 Then
                            For j2 = 1 To NKJH_JJ(0)
                                nzero = NKJH_JJ(j2)
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intNum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intNum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intKnum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intKnum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intJnum = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intJnum
                                InTeach2020(j).DDHH(i)(k).IntNKJH_AR(j2).intHOPT = InTeach2020(j).DDHH(i)(k).IntNKJH_AR(nzero).intHOPT
                            Next j2
                        End If
                    End If
                Next j
            Next k
        Next i

        Erase TranTBL

        gintDAME = RsvDAME
        sJSSETALL(True)
        sJSSETALL(True)

    End Sub

    ''' <summary>
    ''' Renumbers Lesson 1..gintLesson to their own index and rewrites lesson numbers wherever they
    ''' are stored: session and Sentaku CRLT entries, three option tables, wkAfterCLTEs and open
    ''' frmLessonS windows; timetable cells are not touched here.
    ''' </summary>
    Public Sub ReNumLesson()
        Dim j As Integer
        Dim k As Integer
        Dim intMaxNum As Integer
        Dim RsvDAME As Integer
        RsvDAME = gintDAME
        gintDAME = 1
        ' With BackFLG at 0, sItteL runs first, then sItteJ and sItteS only when sessions or
        ' Sentaku entries exist, then sItteO.
        If BackFLG = 0 Then
            sItteL(0)
            If LastSessionIndex > 0 Then sItteJ(0)
            If ChoiceCount > 0 Then sItteS(0)
            sItteO()
        End If

        ' Built as in the other routines: TranTBL(old Lesson number) holds the new index, and 0
        ' where no lesson had that number.
        ReDim TranTBL(gintLesson + 1)
        Dim F As Object
        intMaxNum = gintLesson + 1
        For j = 1 To gintLesson
            If Lesson(j).intNum > intMaxNum Then
                intMaxNum = Lesson(j).intNum
                ReDim Preserve TranTBL(intMaxNum + 1)
            End If
            TranTBL(Lesson(j).intNum) = j
            Lesson(j).intNum = j
        Next j
        If LastSessionIndex > 0 Then
            For j = 1 To LastSessionIndex
                ' Sessions carry their lesson only in CRLT(0), while Sentaku entries use CRLT(1)
                ' to CRLT(intCRLTMAX).
                Sessions(j).CRLT(0).intL = TranTBL(Sessions(j).CRLT(0).intL)
            Next j
        End If
        If ChoiceCount > 0 Then
            For j = 1 To ChoiceCount
                For k = 1 To Sentaku(j).intCRLTMAX
                    Sentaku(j).CRLT(k).intL = TranTBL(Sentaku(j).CRLT(k).intL)
                Next k
            Next j
        End If
        If gintOPTKamMAX > 0 Then
            For j = 1 To gintOPTKamMAX 'option制約2次
                ' Row 1 may hold a negative lesson number; its sign is kept and its magnitude
                ' remapped. Example: -3 with TranTBL(3) = 1 becomes -1.
                If gintOPTKam(1, j) >= 0 Then
                    gintOPTKam(1, j) = TranTBL(gintOPTKam(1, j))
                Else
                    gintOPTKam(1, j) = -TranTBL(Math.Abs(gintOPTKam(1, j)))
                End If
                ' Rows 2 and 3, like all three rows of the after-tables below, must hold numbers
                ' within TranTBL's bounds, 0 included.
                gintOPTKam(2, j) = TranTBL(gintOPTKam(2, j))
                gintOPTKam(3, j) = TranTBL(gintOPTKam(3, j))
            Next j
        End If
        If gintOPTAfterCLMAX > 0 Then
            For j = 1 To gintOPTAfterCLMAX 'option制約2次
                gintOPTAfterCLs(1, j) = TranTBL(gintOPTAfterCLs(1, j))
                gintOPTAfterCLs(2, j) = TranTBL(gintOPTAfterCLs(2, j))
                gintOPTAfterCLs(3, j) = TranTBL(gintOPTAfterCLs(3, j))
            Next j
        End If
        If gintOPTAfterTEMAX > 0 Then
            For j = 1 To gintOPTAfterTEMAX 'option制約2次
                gintOPTAfterTEs(1, j) = TranTBL(gintOPTAfterTEs(1, j))
                gintOPTAfterTEs(2, j) = TranTBL(gintOPTAfterTEs(2, j))
                gintOPTAfterTEs(3, j) = TranTBL(gintOPTAfterTEs(3, j))
            Next j
        End If
        ' All 100 columns are remapped whether used or not; any exception, such as a number past
        ' TranTBL or an array with fewer columns, is swallowed and leaves the columns already done
        ' remapped and the rest unchanged.
        Try
            If wkAfterCLTEs Is Nothing = False Then
                For j = 1 To 100
                    wkAfterCLTEs(1, j) = TranTBL(wkAfterCLTEs(1, j))
                    wkAfterCLTEs(2, j) = TranTBL(wkAfterCLTEs(2, j))
                    wkAfterCLTEs(3, j) = TranTBL(wkAfterCLTEs(3, j))
                Next j
            End If
        Catch ex As Exception

        End Try
        ' F is Object and Option Strict is Off, so lblLesson and frmLessonS_DoubleClick are
        ' reached by late binding on each matching MDI child.
        For Each F In MdiParentForm.Instance.MdiChildren
            If "frmLessonS" = F.Name Then
                ' The label's number is remapped in place; text that Val reads as 0 maps through
                ' TranTBL(0). The DoubleClick handler then runs with the new number already in the
                ' label.
                F.lblLesson.Text = CStr(TranTBL(CInt(Val(F.lblLesson.Text))))
                F.frmLessonS_DoubleClick(F, New System.EventArgs)
            End If
        Next
        Erase TranTBL
        gintDAME = RsvDAME
        sJSSETALL(True)
        sJSSETALL(True)
    End Sub

    Public Function fsMTrim(strS As String) As String
        Dim i As Integer
        Dim strD As String
        Dim StrL As Integer
        Dim BB As String
        fsMTrim = ""
        strD = ""
        StrL = Len(strS)
        ' Len returns 0 for an empty or Nothing string, so both give "" here.
        If StrL = 0 Then Exit Function
        For i = 1 To StrL
            BB = Mid(strS, i, 1)
            If BB <> "　" And BB <> " " And BB <> "" Then
                strD = strD & BB
            End If
        Next i
        fsMTrim = strD
    End Function
    ''' <summary>
    ''' Walks the cell's entries from last to first and writes the class, room, lesson, teacher,
    ''' session and Sentaku numbers of each visited entry into CC, RR, LL, TT, JJ and SS. iCRLTFlg 1
    ''' returns a class number, 3 and 4 return a teacher number, and 2 returns 0; each returned-kind
    ''' number is also pushed onto iCTN when given. Later assignments overwrite earlier ones, so
    ''' outputs end up from the lowest-index entry that sets them.
    ''' </summary>
    Friend Function subiCTNSet(ByRef inTCR As tblINDH2020,
                               ByVal vRoomNo(,) As Integer,
                               ByRef iCRLTFlg As Integer,
                               ByRef CC As Integer,
                               ByRef RR As Integer,
                               ByRef LL As Integer,
                               ByRef TT As Integer,
                               ByRef JJ As Integer,
                               ByRef SS As Integer,
                               Optional ByRef iCTN() As Integer = Nothing) As Integer

        Dim RsvRR As Integer
        Dim RsvTT As Integer
        Dim i As Integer
        Dim k As Integer

        ' Nothing converts to 0 for an Integer, which is what comes back when no entry assigns a
        ' result.
        subiCTNSet = Nothing
        RsvRR = 1
        ' RsvTT keeps the caller's TT, since the loop overwrites TT.
        RsvTT = TT

        '科目数ループ
        For i = inTCR.IntNumZero To 1 Step -1

            ' Entries below 29 take all four numbers from the session's CRLT(0) and clear SS.
            If inTCR.IntNKJH_AR(i).intHOPT < 29 Then
                'JU
                JJ = inTCR.IntNKJH_AR(i).intNum
                CC = Sessions(JJ).CRLT(0).intC
                RR = Sessions(JJ).CRLT(0).intR
                LL = Sessions(JJ).CRLT(0).intL
                TT = Sessions(JJ).CRLT(0).intT
                SS = 0
                Select Case iCRLTFlg
                    Case 1
                        ' The push happens only when the caller passed iCTN; a 0 pushed here is
                        ' ignored by subiCTNINC.
                        If iCTN Is Nothing = False Then Call subiCTNINC(CC, iCTN)
                        subiCTNSet = CC        'CCが配列番号
                    Case 2
                    Case 3
                        If iCTN Is Nothing = False Then Call subiCTNINC(TT, iCTN)
                        subiCTNSet = TT
                    Case 4
                        If iCTN Is Nothing = False Then Call subiCTNINC(TT, iCTN)
                        subiCTNSet = TT
                        ' vRoomNo is read with row 2 and the TT passed in, not the session's
                        ' teacher.
                        RsvRR = vRoomNo(2, RsvTT)
                End Select
            Else
                '先にSJをセット
                SS = inTCR.IntNKJH_AR(i).intNum
                '教室セット
                For k = Define.Sentaku(SS).intCRLTMAX To 1 Step -1

                    ' jFlg is turned into a string and its character at position intKnum, counted
                    ' from 1, must be "○" for CRLT(k) to count; CRLT rows are scanned from last to
                    ' first.
                    If Mid(New String(Define.Sentaku(SS).CRLT(k).jFlg), inTCR.IntNKJH_AR(i).intKnum, 1) = "○" Then
                        JJ = 0
                        Select Case iCRLTFlg
                            Case 1
                                CC = Define.Sentaku(SS).CRLT(k).intC
                                RR = Define.Sentaku(SS).CRLT(k).intR
                                LL = Define.Sentaku(SS).CRLT(k).intL
                                JJ = 0
                                If iCTN Is Nothing = False Then Call subiCTNINC(CC, iCTN)

                                ' The filter compares against TT as it stands now, which a session
                                ' entry met earlier in this loop may already have replaced with
                                ' its own teacher.
                                If TT = Define.Sentaku(SS).CRLT(k).intT Then
                                    subiCTNSet = CC        'CCが配列番号
                                End If
                            Case 2
                            Case 3
                                RR = Define.Sentaku(SS).CRLT(k).intR
                                LL = Define.Sentaku(SS).CRLT(k).intL
                                TT = Define.Sentaku(SS).CRLT(k).intT
                                JJ = 0
                                If iCTN Is Nothing = False Then Call subiCTNINC(TT, iCTN)

                                ' CC here, like RR in case 4, may be the caller's value or one set
                                ' by an earlier session entry in this loop.
                                If CC = Define.Sentaku(SS).CRLT(k).intC Then
                                    subiCTNSet = TT
                                End If
                            Case 4
                                CC = Define.Sentaku(SS).CRLT(k).intC
                                LL = Define.Sentaku(SS).CRLT(k).intL
                                TT = Define.Sentaku(SS).CRLT(k).intT
                                JJ = 0
                                If iCTN Is Nothing = False Then Call subiCTNINC(TT, iCTN)

                                If RR = Define.Sentaku(SS).CRLT(k).intR Then
                                    subiCTNSet = TT
                                End If
                        End Select
                    End If

                Next k
            End If

        Next i

    End Function

    ''' <summary>
    ''' Moves j to the front of the list in iCTN(1) to iCTN(8), shifting the entries before its old
    ''' slot back by one; iCTN(0) is scratch, so the array needs at least nine slots. Example: 5, 3,
    ''' 7, 0… with j = 7 becomes 7, 5, 3, 0…; a j not in the list enters at the front and the value
    ''' in slot 8 drops out.
    ''' </summary>
    Friend Sub subiCTNINC(ByRef j As Integer, ByRef iCTN() As Integer)
        Dim i As Integer
        Dim x As Integer
        ' Zero is never inserted.
        If j = 0 Then Exit Sub
        iCTN(0) = j
        ' Already at the front, so nothing moves.
        If iCTN(0) = iCTN(1) Then Exit Sub
        ' Default 8 when j is absent, so the shift discards slot 8. The search runs from slot 8
        ' down, so with duplicates the highest slot is taken.
        x = 8
        For i = 8 To 1 Step -1
            If iCTN(0) = iCTN(i) Then
                x = i
                Exit For
            End If
        Next i
        For i = x To 1 Step -1
            ' Running from x down to 1 copies each value into the next slot before that value is
            ' overwritten, and the last step copies j from iCTN(0) into iCTN(1).
            iCTN(i) = iCTN(i - 1)
        Next i
    End Sub
End Module
