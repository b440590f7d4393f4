' Prepares the lesson sessions (Sessions) and the choice groups (Sentaku) for timetable placement.
' It checks each entry for a missing class, room, subject or teacher and logs what it finds to
' fmLOG. It also clears slot positions, or re-applies fixed and normal slots through the AIgogo
' placement routines, while counting slots into gintKOMA and unplaced slots into gintNOKORI. Each
' entry's iOPT grid is rebuilt from a clone of gintKihon.NumberMatrix. sJSoutALL and sJSoutAllZ
' zero the counters first, but SETAllJUGYOSub and SETAllSJYUSub only add to them. The module also
' sorts the AIgogo.NOKORI list and repaints the open MDI child forms.
Partial Module MainAndSub

    ''' <summary>
    ''' Checks every session, then every choice group. Incomplete entries are logged and have their
    ''' slots wiped. Complete entries have their fixed slots re-applied and their normal slots
    ''' unplaced, and the slots are counted.
    ''' </summary>
    Public Sub sJSoutALL()
        Dim i As Integer, j As Integer, k As Integer, kk As Integer, m As Integer, mm As Integer
        Dim mojiX As String, mojiY As String
        ' Both error counters and both slot counters start from zero, so after this routine they
        ' reflect only this pass.
        AIgogo.errJUGYO = 0
        AIgogo.errSJUGYO = 0
        gintKOMA = 0
        gintNOKORI = 0

        If LastSessionIndex > 0 Then
            For i = 1 To LastSessionIndex

                ' An entry counts as incomplete when any one of its four identifiers in CRLT(0) is
                ' 0.
                If Sessions(i).CRLT(0).intC = 0 Or Sessions(i).CRLT(0).intR = 0 Or Sessions(i).CRLT(0).intL = 0 Or Sessions(i).CRLT(0).intT = 0 Then
                    AIgogo.errJUGYO = AIgogo.errJUGYO + 1
                    '未設定があれば
                    mojiY = ""
                    ' mojiX only records whether a missing field has already been written, which
                    ' decides whether the next one needs a leading "、". Its letter value is never
                    ' read.
                    mojiX = ""
                    If Sessions(i).CRLT(0).intC = 0 Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                        mojiX = "A"
                    Else
                        ' mojiY collects "field=name" pairs for the fields that are set, joined
                        ' with "：", so the log line can identify the entry.
                        mojiY = "クラス=" & Trim(Class_Renamed(Sessions(i).CRLT(0).intC).strName)
                    End If
                    If Sessions(i).CRLT(0).intR = 0 Then
                        If mojiX = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                            mojiX = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                        End If
                    Else
                        If mojiY = "" Then
                            mojiY = mojiY & "教室=" & Trim(Room(Sessions(i).CRLT(0).intR).strName)
                        Else
                            mojiY = mojiY & "：教室=" & Trim(Room(Sessions(i).CRLT(0).intR).strName)
                        End If
                    End If
                    If Sessions(i).CRLT(0).intL = 0 Then
                        If mojiX = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                            mojiX = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                        End If
                    Else
                        If mojiY = "" Then
                            mojiY = mojiY & "科目=" & Trim(Lesson(Sessions(i).CRLT(0).intL).strName)
                        Else
                            mojiY = mojiY & "：科目=" & Trim(Lesson(Sessions(i).CRLT(0).intL).strName)
                        End If
                    End If
                    If Sessions(i).CRLT(0).intT = 0 Then
                        If mojiX = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                            mojiX = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                        End If
                    Else
                        If mojiY = "" Then
                            mojiY = mojiY & "先生=" & Trim(Teach(Sessions(i).CRLT(0).intT).strName)
                        Else
                            mojiY = mojiY & "：先生=" & Trim(Teach(Sessions(i).CRLT(0).intT).strName)
                        End If
                    End If
                    ' Example: with class and teacher missing, the log gets
                    ' "クラス、先生が未設定(空白)の授業があります（i行目： 教室=…：科目=…）" followed by a line break.
                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の授業があります（" & i & "行目： " & mojiY & "）" & vbCrLf
                    ' Both branches give the incomplete session a fresh copy of the base matrix.
                    ' When it has slots, each slot also loses its day and period and is reset to
                    ' option 10.
                    If Sessions(i).numMAX = 0 Then
                        Sessions(i).iOPT = CType(gintKihon.NumberMatrix.Clone(), Integer(,))
                    Else
                        Sessions(i).iOPT = CType(gintKihon.NumberMatrix.Clone(), Integer(,))
                        For m = 1 To Sessions(i).numMAX
                            Sessions(i).intDnum(m) = 0
                            Sessions(i).intHnum(m) = 0
                            Sessions(i).intNKJH(m).intHOPT = 10
                        Next m
                    End If
                Else
                    '未設定がなければ
                    If Sessions(i).numMAX = 0 Then
                    Else
                        ' mm holds the group number (intJnum) of the previous slot, so consecutive
                        ' slots of one group trigger only one placement call.
                        mm = 0
                        For m = 1 To Sessions(i).numMAX
                            ' For sessions, an option value above 19 marks a fixed slot. The
                            ' choice-group code below uses 39 instead.
                            If Sessions(i).intNKJH(m).intHOPT > 19 Then
                                '確定コマ
                                If mm <> Sessions(i).intNKJH(m).intJnum Then
                                    ' This call is made once per run of slots sharing intJnum and
                                    ' passes Nothing for the count argument. The stored day and
                                    ' period are re-applied as they are.
                                    Call AIgogo.sJSetKakutei(i, m, Nothing, Sessions(i).intDnum(m), Sessions(i).intHnum(m))
                                End If
                                mm = Sessions(i).intNKJH(m).intJnum
                                ' Every fixed slot is counted, not just one per group.
                                ' SETAllJUGYOSub counts only the slot whose intKnum equals
                                ' intJnum.
                                gintKOMA = gintKOMA + 1
                            Else
                                '通常コマ
                                Sessions(i).intDnum(m) = 0
                                Sessions(i).intHnum(m) = 0
                                mm = Sessions(i).intNKJH(m).intJnum
                                ' Only the slot whose intKnum equals its intJnum is counted, so a
                                ' two-period group adds 1 to both gintKOMA and gintNOKORI.
                                If Sessions(i).intNKJH(m).intKnum = Sessions(i).intNKJH(m).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                    gintNOKORI = gintNOKORI + 1
                                End If
                            End If
                        Next m
                    End If

                    '教室選択（同時開講）以外で授業時数≧日数 ただし2時間連続はその限りではない
                    If Sessions(i).numMAX > gintDay And gintONAJI > 0 And Sessions(i).intSpecialP <> 1 Then
                        ' The warning fires when the session has more slots than there are days,
                        ' gintONAJI is positive, and intSpecialP is not 1. One case is exempt: the
                        ' subject allows two periods a day, AvailableDays is set, and the slot
                        ' count is under twice the day count. Example: with gintDay = 5, 6 slots
                        ' are exempt but 10 are not.
                        If Sessions(i).CRLT(0).intL > 0 AndAlso Lesson(Sessions(i).CRLT(0).intL).int2PerDay > 0 AndAlso Sessions(i).AvailableDays IsNot Nothing AndAlso Sessions(i).numMAX < (gintDay * 2) Then
                            '2時間連続の場合は条件付きで適用
                        Else
                            ' All four identifiers are non-zero in this branch, so every name
                            ' lookup has a valid index.
                            mojiY = "クラス=" & Trim(Class_Renamed(Sessions(i).CRLT(0).intC).strName)
                            mojiY = mojiY & "：教室=" & Trim(Room(Sessions(i).CRLT(0).intR).strName)
                            mojiY = mojiY & "：科目=" & Trim(Lesson(Sessions(i).CRLT(0).intL).strName)
                            mojiY = mojiY & "：先生=" & Trim(Teach(Sessions(i).CRLT(0).intT).strName)
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（" & i & "行目： " & mojiY & "）" & vbCrLf
                        End If
                    End If
                End If
            Next i
        End If

        ' Choice groups are handled like sessions, except that each row CRLT(1..intCRLTMAX) is
        ' checked and the fixed-slot threshold is 39.
        If ChoiceCount > 0 Then
            For k = 1 To ChoiceCount
                m = 0
                ' A group with no CRLT rows is skipped entirely. Its slots are neither cleared nor
                ' counted.
                If Sentaku(k).intCRLTMAX > 0 Then
                    '未設定があればはじく
                    For i = 1 To Sentaku(k).intCRLTMAX
                        ' errSJUGYO is increased for every incomplete row, but only the first
                        ' incomplete row of a group is written to the log.
                        If Sentaku(k).CRLT(i).intC = 0 Or Sentaku(k).CRLT(i).intR = 0 Or Sentaku(k).CRLT(i).intL = 0 Or Sentaku(k).CRLT(i).intT = 0 Then
                            AIgogo.errSJUGYO = AIgogo.errSJUGYO + 1
                            '未設定があれば
                            If m = 0 Then
                                ' The message format is the same as for sessions, but it names the
                                ' group by strName instead of a row number.
                                mojiY = ""
                                mojiX = ""
                                If Sentaku(k).CRLT(i).intC = 0 Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                                    mojiX = "B"
                                Else
                                    mojiY = "クラス=" & Trim(Class_Renamed(Sentaku(k).CRLT(i).intC).strName)
                                End If
                                If Sentaku(k).CRLT(i).intR = 0 Then
                                    If mojiX = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                                        mojiX = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                                    End If
                                Else
                                    If mojiY = "" Then
                                        mojiY = mojiY & "教室=" & Trim(Room(Sentaku(k).CRLT(i).intR).strName)
                                    Else
                                        mojiY = mojiY & "：教室=" & Trim(Room(Sentaku(k).CRLT(i).intR).strName)
                                    End If
                                End If
                                If Sentaku(k).CRLT(i).intL = 0 Then
                                    If mojiX = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                                        mojiX = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                                    End If
                                Else
                                    If mojiY = "" Then
                                        mojiY = mojiY & "科目=" & Trim(Lesson(Sentaku(k).CRLT(i).intL).strName)
                                    Else
                                        mojiY = mojiY & "：科目=" & Trim(Lesson(Sentaku(k).CRLT(i).intL).strName)
                                    End If
                                End If
                                If Sentaku(k).CRLT(i).intT = 0 Then
                                    If mojiX = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                                        mojiX = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                                    End If
                                Else
                                    If mojiY = "" Then
                                        mojiY = mojiY & "先生=" & Trim(Teach(Sentaku(k).CRLT(i).intT).strName)
                                    Else
                                        mojiY = mojiY & "：先生=" & Trim(Teach(Sentaku(k).CRLT(i).intT).strName)
                                    End If
                                End If
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の選択合同展開ＴＴ授業があります（" & Trim(Sentaku(k).strName) & "： " & mojiY & "）" & vbCrLf
                            End If
                            ' Once set, m suppresses further log lines for this group and also
                            ' keeps its slots untouched below.
                            m = 1
                        End If
                    Next i
                    If m = 0 Then
                        '未設定がなければ
                        If Sentaku(k).numMAX = 0 Then
                        Else
                            kk = 0
                            For j = 1 To Sentaku(k).numMAX
                                ' Fixed choice-group slots have an option above 39. Otherwise the
                                ' handling mirrors the session loop, with kk in place of mm and
                                ' sJSetKakutei2 as the placement call.
                                If Sentaku(k).intNKJH(j).intHOPT > 39 Then
                                    '確定コマ
                                    If kk <> Sentaku(k).intNKJH(j).intJnum Then
                                        Call AIgogo.sJSetKakutei2(k, j, Nothing, Sentaku(k).intDnum(j), Sentaku(k).intHnum(j))
                                    End If
                                    kk = Sentaku(k).intNKJH(j).intJnum
                                    gintKOMA = gintKOMA + 1
                                Else
                                    '通常コマ
                                    Sentaku(k).intDnum(j) = 0
                                    Sentaku(k).intHnum(j) = 0
                                    kk = Sentaku(k).intNKJH(j).intJnum
                                    If Sentaku(k).intNKJH(j).intKnum = Sentaku(k).intNKJH(j).intJnum Then
                                        gintKOMA = gintKOMA + 1
                                        gintNOKORI = gintNOKORI + 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next k
        End If
    End Sub

    ''' <summary>
    ''' Wipes every slot of every session and choice group. Each slot's day, period and option are
    ''' zeroed, then numMAX is set to 0, which leaves no slots. The four counters are reset as well.
    ''' </summary>
    Public Sub sJSoutAllZ()
        Dim i As Integer, j As Integer, k As Integer, m As Integer, kk As Integer, mm As Integer

        AIgogo.errJUGYO = 0
        AIgogo.errSJUGYO = 0
        gintKOMA = 0
        gintNOKORI = 0

        If LastSessionIndex > 0 Then
            For i = 1 To LastSessionIndex
                If Sessions(i).numMAX = 0 Then
                Else
                    mm = 0
                    For k = 1 To Sessions(i).numMAX
                        Sessions(i).intDnum(k) = 0
                        Sessions(i).intHnum(k) = 0
                        Sessions(i).intNKJH(k).intHOPT = 0
                    Next k
                    ' Setting numMAX to 0 makes later loops over 1..numMAX skip this session
                    ' entirely.
                    Sessions(i).numMAX = 0
                End If
            Next i
        End If
        If ChoiceCount > 0 Then
            For k = 1 To ChoiceCount
                m = 0
                ' A choice group without CRLT rows keeps its old slot values, but its numMAX is
                ' still zeroed at the end of this iteration.
                If Sentaku(k).intCRLTMAX > 0 Then
                    kk = 0
                    For j = 1 To Sentaku(k).numMAX
                        Sentaku(k).intDnum(j) = 0
                        Sentaku(k).intHnum(j) = 0
                        Sentaku(k).intNKJH(j).intHOPT = 0
                    Next j
                End If
                Sentaku(k).numMAX = 0
            Next k
        End If
    End Sub
    ''' <summary>
    ''' Sorts AIgogo.NOKORI by a pair of keys chosen by index. Index 1 sorts by class then subject,
    ''' 2 by room then teacher, 3 by subject then class, and 4 by teacher then class. Index 0, or
    ''' any other value, leaves the array unchanged.
    ''' </summary>
    Public Sub SsortNokori(ByVal index As Integer)
        Dim kk As Integer = 0
        Select Case index
            Case 0
            Case 1
                '学年選択ソート
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                ' Each comparer orders entries in ascending order by the first key and falls back
                ' to the second key on a tie. Array.Sort is not stable, so the order of entries
                ' equal on both keys is not preserved.
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI)
                                              If left.intC <> right.intC Then
                                                  Return CShort(left.intC - right.intC)
                                              Else
                                                  Return CShort(left.intL - right.intL)
                                              End If
                                          End Function)
            Case 2
                '教室選択ソート
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI)
                                              If left.intR <> right.intR Then
                                                  Return CShort(left.intR - right.intR)
                                              Else
                                                  Return CShort(left.intT - right.intT)
                                              End If
                                          End Function)
            Case 3
                '科目選択ソート
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI)
                                              If left.intL <> right.intL Then
                                                  Return CShort(left.intL - right.intL)
                                              Else
                                                  Return CShort(left.intC - right.intC)
                                              End If
                                          End Function)
            Case 4
                '先生選択ソート
                Array.Resize(AIgogo.NOKORI, AIgogo.NOKORI(0).intNum + 1)
                Array.Sort(AIgogo.NOKORI, Function(left As AIgogo.tblNOKORI, right As AIgogo.tblNOKORI)
                                              If left.intT <> right.intT Then
                                                  Return CShort(left.intT - right.intT)
                                              Else
                                                  Return CShort(left.intC - right.intC)
                                              End If
                                          End Function)
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds each session's iOPT grid from its stored slots, then hands fixed and normal slots
    ''' to the AIgogo placement routines. gintKOMA and gintNOKORI are not reset here, so the counts
    ''' add to whatever they held on entry.
    ''' </summary>
    Public Sub SETAllJUGYOSub()
        Dim i As Integer, j As Integer, k As Integer, m As Integer, mm As Integer, d As Integer, h As Integer

        If LastSessionIndex > 0 Then
            For i = 1 To LastSessionIndex
                ' Every session gets a fresh grid, including sessions that fail the completeness
                ' check below.
                Sessions(i).iOPT = CType(gintKihon.NumberMatrix.Clone(), Integer(,))
                ' A missing room is tolerated when gSPFlg2 is 5 or more, and a missing teacher
                ' when gSPFlg is 5 or more. A missing class or subject always skips the session.
                If Sessions(i).CRLT(0).intC <> 0 And (Sessions(i).CRLT(0).intR <> 0 Or gSPFlg2 >= 5) And Sessions(i).CRLT(0).intL <> 0 And (Sessions(i).CRLT(0).intT <> 0 Or gSPFlg >= 5) Then
                    '未設定がなければ
                    If Sessions(i).numMAX > 0 Then
                        mm = 0
                        For k = 1 To Sessions(i).numMAX
                            ' The grid cell receives the option value the slot had on entry,
                            ' before the demotion loop below can lower it.
                            If Sessions(i).intDnum(k) > 0 And Sessions(i).intHnum(k) > 0 Then
                                Sessions(i).iOPT(Sessions(i).intDnum(k), Sessions(i).intHnum(k)) = Sessions(i).intNKJH(k).intHOPT
                            Else
                                ' A negative day or period is treated as unplaced and reset to 0.
                                If Sessions(i).intDnum(k) < 0 OrElse Sessions(i).intHnum(k) < 0 Then
                                    Sessions(i).intDnum(k) = 0
                                    Sessions(i).intHnum(k) = 0
                                End If
                            End If

                            ' j counts the slots sharing this slot's intJnum, including the slot
                            ' itself. Example: two slots with group 3 give j = 2.
                            j = 0
                            For m = 1 To Sessions(i).numMAX
                                If Sessions(i).intNKJH(k).intJnum = Sessions(i).intNKJH(m).intJnum Then j = j + 1 '２時間続き
                            Next
                            ' A fixed slot without both a day and a period loses 10 per pass until
                            ' it has a position or drops to 19 or below. Example: an unplaced 35
                            ' becomes 25, then 15, and is then treated as normal.
                            Do While Sessions(i).intNKJH(k).intHOPT > 19
                                d = Sessions(i).intDnum(k)
                                h = Sessions(i).intHnum(k)
                                If d <> 0 And h <> 0 Then Exit Do
                                Sessions(i).intNKJH(k).intHOPT -= 10
                            Loop
                            ' If the value is still above 19, the loop must have ended through
                            ' Exit Do, so d and h hold this slot's non-zero day and period.
                            If Sessions(i).intNKJH(k).intHOPT > 19 Then
                                '確定コマ
                                If mm <> Sessions(i).intNKJH(k).intJnum Then
                                    ' The fixed placement is made once per run of slots sharing
                                    ' intJnum. If a slot's intJnum is 0 at the start of a session,
                                    ' it matches mm's initial value and triggers no call.
                                    Call AIgogo.sJSetKakutei(i, k, j, d, h)
                                End If
                                mm = Sessions(i).intNKJH(k).intJnum
                                If Sessions(i).intNKJH(k).intKnum = Sessions(i).intNKJH(k).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                End If
                            Else
                                '通常コマ
                                If mm <> Sessions(i).intNKJH(k).intJnum Then Call AIgogo.sJSetTujyo(i, k, j, Sessions(i).intDnum(k), Sessions(i).intHnum(k), Sessions(i).intNKJH(k).intKnum)
                                ' mm is updated after the once-per-group normal placement call in
                                ' the line above, so later slots of the same group skip that call.
                                mm = Sessions(i).intNKJH(k).intJnum
                                If Sessions(i).intNKJH(k).intKnum = Sessions(i).intNKJH(k).intJnum Then
                                    gintKOMA = gintKOMA + 1
                                    ' A group counts as remaining only when its counted slot has
                                    ' neither a day nor a period after placement.
                                    If Sessions(i).intDnum(k) = 0 And Sessions(i).intHnum(k) = 0 Then gintNOKORI = gintNOKORI + 1
                                End If
                            End If
                        Next k
                    End If
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Does for choice groups what SETAllJUGYOSub does for sessions, with fixed slots above 39.
    ''' Slots in the 10–29 range are moved up into 30–39 and left unplaced. As above, the counters
    ''' only accumulate.
    ''' </summary>
    Public Sub SETAllSJYUSub()
        Dim i As Integer, j As Integer, k As Integer, kk As Integer, m As Integer, h As Integer, r As Integer, s As Integer, ii As Integer
        If ChoiceCount > 0 Then
            For k = 1 To ChoiceCount
                Sentaku(k).iOPT = CType(gintKihon.NumberMatrix.Clone(), Integer(,))
                m = 0
                If Sentaku(k).intCRLTMAX > 0 Then
                    '未設定があればはじく
                    For i = 1 To Sentaku(k).intCRLTMAX
                        ' And binds tighter than Or here, so a row is rejected for a missing class
                        ' or subject, or for a missing room while gSPFlg2 is 0, or for a missing
                        ' teacher while gSPFlg is 0.
                        If Sentaku(k).CRLT(i).intC = 0 Or Sentaku(k).CRLT(i).intR = 0 And gSPFlg2 = 0 Or Sentaku(k).CRLT(i).intL = 0 Or Sentaku(k).CRLT(i).intT = 0 And gSPFlg = 0 Then
                            m = 1
                            Exit For
                        End If
                    Next i
                    ' Unlike sJSoutALL, a rejected group is neither logged nor counted. Its grid
                    ' stays at the fresh copy.
                    If m = 0 Then
                        '未設定がなければ
                        If Sentaku(k).numMAX = 0 Then
                        Else
                            kk = 0
                            For j = 1 To Sentaku(k).numMAX
                                If Sentaku(k).intDnum(j) > 0 And Sentaku(k).intHnum(j) > 0 Then
                                    ' As for sessions, the grid cell takes the option value held
                                    ' before any adjustment below.
                                    Sentaku(k).iOPT(Sentaku(k).intDnum(j), Sentaku(k).intHnum(j)) = Sentaku(k).intNKJH(j).intHOPT
                                Else
                                    '負の値を打開
                                    If Sentaku(k).intDnum(j) < 0 OrElse Sentaku(k).intHnum(j) < 0 Then
                                        ' A negative day or period is cleared to 0 so the slot
                                        ' counts as unplaced.
                                        Sentaku(k).intDnum(j) = 0
                                        Sentaku(k).intHnum(j) = 0
                                    End If
                                End If
                                ' ii counts the slots in this group that share this slot's
                                ' intJnum, including the slot itself.
                                ii = 0
                                For r = 1 To Sentaku(k).numMAX
                                    If Sentaku(k).intNKJH(j).intJnum = Sentaku(k).intNKJH(r).intJnum Then
                                        ii = ii + 1
                                    End If
                                Next
                                ' An unplaced slot above 39 loses 10 per pass until it has a
                                ' positive day and period or falls to 39 or below. Example: an
                                ' unplaced 45 becomes 35 and goes on to the normal branch.
                                Do While Sentaku(k).intNKJH(j).intHOPT > 39
                                    s = Sentaku(k).intDnum(j)
                                    h = Sentaku(k).intHnum(j)
                                    If s > 0 And h > 0 Then Exit Do
                                    Sentaku(k).intNKJH(j).intHOPT -= 10
                                Loop
                                ' Reaching this branch means the loop exited with s and h
                                ' positive, so they are this slot's position.
                                If Sentaku(k).intNKJH(j).intHOPT > 39 Then
                                    '確定コマ
                                    If kk <> Sentaku(k).intNKJH(j).intJnum Then
                                        Call AIgogo.sJSetKakutei2(k, j, ii, s, h)
                                    End If
                                    kk = Sentaku(k).intNKJH(j).intJnum

                                    If Sentaku(k).intNKJH(j).intKnum = Sentaku(k).intNKJH(j).intJnum Then
                                        gintKOMA = gintKOMA + 1
                                    End If
                                Else
                                    ' A value of 20–29 becomes 30–39 and the slot is unplaced. No
                                    ' placement call is made, nothing is counted, and kk is not
                                    ' updated.
                                    If Sentaku(k).intNKJH(j).intHOPT < 30 AndAlso Sentaku(k).intNKJH(j).intHOPT > 19 Then
                                        Sentaku(k).intNKJH(j).intHOPT += 10
                                        Sentaku(k).intDnum(j) = 0
                                        Sentaku(k).intHnum(j) = 0
                                    Else
                                        ' A value of 10–19 is raised by 20 into 30–39 and
                                        ' unplaced, with the same effects as the branch above.
                                        ' Example: 15 becomes 35.
                                        If Sentaku(k).intNKJH(j).intHOPT < 20 AndAlso Sentaku(k).intNKJH(j).intHOPT > 9 Then
                                            Sentaku(k).intNKJH(j).intHOPT += 20
                                            Sentaku(k).intDnum(j) = 0
                                            Sentaku(k).intHnum(j) = 0
                                        Else
                                            '通常コマ
                                            If kk <> Sentaku(k).intNKJH(j).intJnum Then Call AIgogo.sJSetTujyo2(k, j, ii, Sentaku(k).intDnum(j), Sentaku(k).intHnum(j))
                                            ' This is reached for values below 10 or from 30 to
                                            ' 39, after the once-per-group normal placement call
                                            ' in the line above. Counting follows the session
                                            ' rule.
                                            kk = Sentaku(k).intNKJH(j).intJnum
                                            If Sentaku(k).intNKJH(j).intKnum = Sentaku(k).intNKJH(j).intJnum Then
                                                gintKOMA = gintKOMA + 1
                                                If Sentaku(k).intDnum(j) = 0 And Sentaku(k).intHnum(j) = 0 Then gintNOKORI = gintNOKORI + 1
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next k
        End If
    End Sub

    ''' <summary>
    ''' Calls FrmTHREAD on every MDI child of the main form that is visible and not disposed, then
    ''' forces a garbage collection.
    ''' </summary>
    Public Sub sfrmPaintALL()
        Dim Form As Form
        For Each Form In MdiParentForm.Instance.MdiChildren
            ' Disposed children are skipped before their Visible property is read.
            If Form.IsDisposed = False Then
                If Form.Visible Then
                    FrmTHREAD(Form)
                End If
            End If
        Next
        ' A full collection is forced once, after all the child forms have been handled.
        GC.Collect()
    End Sub

End Module
