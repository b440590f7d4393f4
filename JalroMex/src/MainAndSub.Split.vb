' Splits a session's scheduled entries off into a new session, copies session records into the
' shared Sessions array, re-points homeroom-type lessons when a class's teacher changes, orders
' two sessions by one chosen field, and builds multi-line description texts for a class, room and
' teacher. fJSplit and fJSplit2 both add one slot after LastSessionIndex, clone the source with
' tJYUGYOClones and call sItteJ on the copy. They then move the chosen entries across, compact the
' rest, and rewrite their ByRef arguments so the caller carries on with the copy. Sessions,
' Sentaku, Lesson, Class_Renamed, Room and Teach are module-level arrays that these methods read
' or write.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Moves every entry whose group number intJnum equals Jn into a new session and leaves the
    ''' rest in JJ. It returns 1 and changes nothing when every entry matches, since nothing would
    ''' remain. Otherwise it returns 0 with JJ set to the new index and Jn to 1. Example: intJnum
    ''' values 1,2,2 with Jn=2 give a copy with two entries (intKnum 1 and 2) and leave JJ with
    ''' numMAX 1.
    ''' </summary>
    Function fJSplit(ByRef JJ As Integer, ByRef Jn As Integer) As Integer

        Dim JNflg, cc, JP As Integer

        ' JNflg counts the matches, and the compaction below shifts by this count, so it assumes
        ' the matching entries sit next to each other.
        JNflg = 0
        JP = Sessions(JJ).numMAX
        For cc = 1 To JP
            If Jn = Sessions(JJ).intNKJH(cc).intJnum Then
                JNflg += 1
            End If
        Next

        If JNflg = Sessions(JJ).numMAX Then 'この授業班はすべてこの時間に開始なのでおしまい
            Return 1 '従前どおりで
        End If
        'ここで元の授業を複写して、複写を新規授業とする
        LastSessionIndex += 1
        ' After this the array reaches LastSessionIndex + 1 and that extra slot is initialized,
        ' while the clone fills the new LastSessionIndex.
        ReDim Preserve Sessions(LastSessionIndex + 1)

        Sessions(LastSessionIndex + 1).Initialize()
        ' The clone starts with all of JJ's entries; the loop below rebuilds its list from empty.
        Sessions(LastSessionIndex) = tJYUGYOClones(Sessions(JJ))
        Call sItteJ(LastSessionIndex) 'シリアル再設定

        '複写した側の時間をクリア
        Sessions(LastSessionIndex).numMAX = 0
        ' Bounded by JJ's count before it is reduced. Each pass clears slot cc of the copy before
        ' appending at position numMAX, which is never above cc, so later clears never wipe an
        ' entry already copied.
        For cc = 1 To Sessions(JJ).numMAX
            Sessions(LastSessionIndex).intDnum(cc) = 0
            Sessions(LastSessionIndex).intHnum(cc) = 0
            Sessions(LastSessionIndex).intNKJH(cc).intJnum = 0
            Sessions(LastSessionIndex).intNKJH(cc).intKnum = 0
            Sessions(LastSessionIndex).intNKJH(cc).intHOPT = 0
            If Jn = Sessions(JJ).intNKJH(cc).intJnum Then
                ' 複写側に開始時間を複写する
                Sessions(LastSessionIndex).numMAX += 1
                Sessions(LastSessionIndex).intDnum(Sessions(LastSessionIndex).numMAX) = Sessions(JJ).intDnum(cc)
                Sessions(LastSessionIndex).intHnum(Sessions(LastSessionIndex).numMAX) = Sessions(JJ).intHnum(cc)
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intHOPT = Sessions(JJ).intNKJH(cc).intHOPT
                ' In the copy the moved entries form group 1, and intKnum holds each one's
                ' position in that group.
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intJnum = 1
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intKnum = Sessions(LastSessionIndex).numMAX
            End If

            ' From the first matching entry on, each slot of JJ takes the entry JNflg places
            ' later, with its group number lowered by JNflg. Slots that would read past 32 are
            ' zeroed instead.
            If Jn <= Sessions(JJ).intNKJH(cc).intJnum Then
                If cc + JNflg <= 32 Then
                    Sessions(JJ).intDnum(cc) = Sessions(JJ).intDnum(cc + JNflg)
                    Sessions(JJ).intHnum(cc) = Sessions(JJ).intHnum(cc + JNflg)
                    Sessions(JJ).intNKJH(cc).intHOPT = Sessions(JJ).intNKJH(cc + JNflg).intHOPT
                    Sessions(JJ).intNKJH(cc).intJnum = Sessions(JJ).intNKJH(cc + JNflg).intJnum - JNflg
                Else
                    Sessions(JJ).intDnum(cc) = 0
                    Sessions(JJ).intHnum(cc) = 0
                    Sessions(JJ).intNKJH(cc).intHOPT = 0
                    Sessions(JJ).intNKJH(cc).intJnum = 0
                    Sessions(JJ).intNKJH(cc).intKnum = 0
                End If
            End If
        Next
        '元の側を減じる
        Sessions(JJ).numMAX = Sessions(JJ).numMAX - JNflg

        ' The ByRef parameters now point at the copy and its only group, so the caller continues
        ' with the split-off part.
        JJ = LastSessionIndex
        Jn = 1

        Return 0
    End Function

    ''' <summary>
    ''' Same split as fJSplit, but entries are selected by intKnum = KN, and afterwards the group
    ''' numbers and continuity codes of the entries left in JJ are rebuilt. The copy always ends
    ''' with one entry, at position 1, with intHOPT 10; when several entries match, each later one
    ''' overwrites the earlier. Returns 1 without change if all entries match, else 0 with JJ and KN
    ''' set to the new session and 1.
    ''' </summary>
    Function fJSplit2(ByRef JJ As Integer, ByRef KN As Integer) As Integer

        Dim JNflg, cc, JP As Integer

        JNflg = 0
        JP = Sessions(JJ).numMAX
        For cc = 1 To JP
            If KN = Sessions(JJ).intNKJH(cc).intKnum Then
                JNflg += 1
            End If
        Next
        If JNflg = Sessions(JJ).numMAX Then 'この授業班はすべてこの時間に開始なのでおしまい
            Return 1 '従前どおりで
        End If
        'ここで元の授業を複写して、複写を新規授業とする
        LastSessionIndex += 1
        ReDim Preserve Sessions(LastSessionIndex + 1)

        Sessions(LastSessionIndex + 1).Initialize()
        Sessions(LastSessionIndex) = tJYUGYOClones(Sessions(JJ))
        Call sItteJ(LastSessionIndex) 'シリアル再設定
        '複写した側の時間をクリア
        Sessions(LastSessionIndex).numMAX = 0
        For cc = 1 To Sessions(JJ).numMAX
            Sessions(LastSessionIndex).intDnum(cc) = 0
            Sessions(LastSessionIndex).intHnum(cc) = 0
            Sessions(LastSessionIndex).intNKJH(cc).intJnum = 0
            Sessions(LastSessionIndex).intNKJH(cc).intKnum = 0
            Sessions(LastSessionIndex).intNKJH(cc).intHOPT = 0
            If KN = Sessions(JJ).intNKJH(cc).intKnum Then
                ' 複写側に開始時間を複写する
                Sessions(LastSessionIndex).numMAX = 1
                Sessions(LastSessionIndex).intDnum(Sessions(LastSessionIndex).numMAX) = Sessions(JJ).intDnum(cc)
                Sessions(LastSessionIndex).intHnum(Sessions(LastSessionIndex).numMAX) = Sessions(JJ).intHnum(cc)
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intHOPT = 10
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intJnum = 1
                Sessions(LastSessionIndex).intNKJH(Sessions(LastSessionIndex).numMAX).intKnum = 1
            End If

            ' Entries shifted here keep their intJnum unchanged; the loop after the count
            ' reduction recomputes group numbers.
            If KN <= Sessions(JJ).intNKJH(cc).intKnum Then
                If cc + JNflg <= 32 Then
                    Sessions(JJ).intDnum(cc) = Sessions(JJ).intDnum(cc + JNflg)
                    Sessions(JJ).intHnum(cc) = Sessions(JJ).intHnum(cc + JNflg)
                    Sessions(JJ).intNKJH(cc).intHOPT = Sessions(JJ).intNKJH(cc + JNflg).intHOPT
                    Sessions(JJ).intNKJH(cc).intJnum = Sessions(JJ).intNKJH(cc + JNflg).intJnum
                Else
                    Sessions(JJ).intDnum(cc) = 0
                    Sessions(JJ).intHnum(cc) = 0
                    Sessions(JJ).intNKJH(cc).intHOPT = 0
                    Sessions(JJ).intNKJH(cc).intJnum = 0
                    Sessions(JJ).intNKJH(cc).intKnum = 0
                End If
            End If
        Next
        '元の側を減じる
        Sessions(JJ).numMAX = Sessions(JJ).numMAX - JNflg

        '元の側の時間番号と連続指定を振り直す
        Sessions(JJ).intNKJH(0).intJnum = 0
        ' Each remaining entry first becomes its own group (intJnum taken from intKnum) with
        ' intHOPT reduced to base 10 or 20; anything outside 20 to 23 becomes 10. An entry on the
        ' same intDnum as its predecessor, with intHnum one higher, joins the predecessor's group,
        ' and the codes are rewritten as first, middle and last of a run. Example: three
        ' back-to-back entries in the 10 family end as 11, 12, 13, and in the 20 family as 21, 22,
        ' 23.
        For cc = 1 To Sessions(JJ).numMAX
            Sessions(JJ).intNKJH(cc).intJnum = Sessions(JJ).intNKJH(cc).intKnum
            Select Case Sessions(JJ).intNKJH(cc).intHOPT
                Case 10 To 13
                    Sessions(JJ).intNKJH(cc).intHOPT = 10
                Case 20 To 23
                    Sessions(JJ).intNKJH(cc).intHOPT = 20
                Case Else
                    Sessions(JJ).intNKJH(cc).intHOPT = 10
            End Select
            If cc > 1 Then
                If Sessions(JJ).intDnum(cc - 1) = Sessions(JJ).intDnum(cc) And Sessions(JJ).intHnum(cc - 1) = Sessions(JJ).intHnum(cc) - 1 Then
                    Sessions(JJ).intNKJH(cc).intJnum = Sessions(JJ).intNKJH(cc - 1).intJnum
                    ' The family comes from the current entry. The predecessor is switched to that
                    ' family's start code, or to its middle code if it was already the end of a
                    ' run.
                    If Sessions(JJ).intNKJH(cc).intHOPT > 19 Then
                        If Sessions(JJ).intNKJH(cc - 1).intHOPT = 23 Then
                            Sessions(JJ).intNKJH(cc - 1).intHOPT = 22
                        Else
                            Sessions(JJ).intNKJH(cc - 1).intHOPT = 21
                        End If
                        Sessions(JJ).intNKJH(cc).intHOPT = 23
                    Else
                        If Sessions(JJ).intNKJH(cc - 1).intHOPT = 13 Then
                            Sessions(JJ).intNKJH(cc - 1).intHOPT = 12
                        Else
                            Sessions(JJ).intNKJH(cc - 1).intHOPT = 11
                        End If
                        Sessions(JJ).intNKJH(cc).intHOPT = 13
                    End If
                End If
            End If
        Next

        JJ = LastSessionIndex
        KN = 1

        Return 0
    End Function

    ''' <summary>
    ''' Writes the given records into Sessions from index popIndexj onward, in order, overwriting
    ''' what is there. If they would not fit, the array grows so its last index is popIndexj plus
    ''' the count. Every slot whose iOPT is Nothing, including the new ones, is then initialized.
    ''' LastSessionIndex is not changed here.
    ''' </summary>
    Sub AddJyuGyoRange(ByVal pJyugyo() As TblAllJYUGYO, popIndexj As Integer)
        Dim p1 As Integer = popIndexj
        If p1 + pJyugyo.Length > Sessions.Length Then
            ReDim Preserve Sessions(p1 + pJyugyo.Length)

            For ii As Integer = 0 To Sessions.Length - 1
                If Sessions(ii).iOPT Is Nothing Then Sessions(ii).Initialize()
            Next
        End If
        ' The lambda captures p1 and advances it after each assignment, so the records land at
        ' consecutive indices.
        Array.ForEach(pJyugyo, Sub(x)
                                   Sessions(p1) = x
                                   p1 += 1
                               End Sub)
    End Sub

    ''' <summary>
    ''' Works only on lessons whose trimmed name is in the list below or equals GSTRLHRname. Entries
    ''' of class CC taught by TT get teacher 0. Entries of class NewCC with another teacher are
    ''' handed to sJchange, or sSchange for choice groups, with code 4, their current teacher and
    ''' TT. Ordinary sessions are checked only at CRLT(0); Sentaku groups are checked at every CRLT
    ''' from 1 to intCRLTMAX. The four copies of the name list must be kept identical.
    ''' </summary>
    Sub sSJTanninCHG(ByRef TT As Integer, ByRef CC As Short, ByRef NewCC As Short)
        Dim ll, jj As Short
        ' sItteJ and sItteS are both called with 0 before either scan.
        Call sItteJ(0)
        Call sItteS(0)
        '移送先と入替先が同じ科目だったとき、お互いに入れ替わらないように一方を未設定とする。
        For jj = 1 To LastSessionIndex
            If Sessions(jj).CRLT(0).intC = CC And Sessions(jj).CRLT(0).intT = TT Then
                Select Case Trim(Lesson(Sessions(jj).CRLT(0).intL).strName)
                    Case Is = "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                        Sessions(jj).CRLT(0).intT = 0
                End Select
            End If
            If Sessions(jj).CRLT(0).intC = NewCC And Sessions(jj).CRLT(0).intT <> TT Then
                Select Case Trim(Lesson(Sessions(jj).CRLT(0).intL).strName)
                    Case Is = "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                        Call sJchange(jj, 4, Sessions(jj).CRLT(0).intT, TT)
                End Select
            End If
        Next

        Dim j As Short
        ' The same two steps for choice groups; sSchange also receives the CRLT position ll.
        For j = 1 To ChoiceCount
            For ll = 1 To Sentaku(j).intCRLTMAX

                If Sentaku(j).CRLT(ll).intC = CC And Sentaku(j).CRLT(ll).intT = TT Then
                    Select Case Trim(Lesson(Sentaku(j).CRLT(ll).intL).strName)
                        Case Is = "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                            Sentaku(j).CRLT(ll).intT = 0
                    End Select
                End If

                If Sentaku(j).CRLT(ll).intC = NewCC And Sentaku(j).CRLT(ll).intT <> TT Then
                    Select Case Trim(Lesson(Sentaku(j).CRLT(ll).intL).strName)
                        Case Is = "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", "道徳", "総合", "総合的学習", "課題研究", GSTRLHRname
                            Call sSchange(j, 4, Sentaku(j).CRLT(ll).intT, TT, ll)
                    End Select
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns 1 when s1 should come after s2, otherwise 0, by one field of CRLT entries 1 to
    ''' intCRLTMAX chosen by SFlg: 1 teacher, 2 lesson, 3 class, 4 room. Each session's values are
    ''' first gathered into an ascending list without duplicates. The two lists are then compared
    ''' element by element.
    ''' </summary>
    Function funSComp(ByRef s1 As TblAllJYUGYO, ByRef s2 As TblAllJYUGYO, ByRef SFlg As Integer) As Integer
        Dim kensa As Integer
        Dim NUMS1(40), NUMS2(40) As Integer
        Dim i, j, k, TMP As Integer
        Dim JJ As Integer

        i = 1
        ' Slot 0 keeps the raw entry count, which bounds the comparison below; the sorted distinct
        ' values start at slot 1.
        NUMS1(0) = s1.intCRLTMAX
        For j = 1 To s1.intCRLTMAX
            Select Case SFlg
                Case Is = 1
                    '先生
                    TMP = s1.CRLT(j).intT
                Case Is = 2
                    'かもok
                    TMP = s1.CRLT(j).intL
                Case Is = 3
                    TMP = s1.CRLT(j).intC
                Case Is = 4
                    '教室
                    TMP = s1.CRLT(j).intR
            End Select

            ' Insertion step: a value equal to one already stored is dropped (TMP becomes 0, so i
            ' does not grow). A value smaller than a stored one is inserted there after shifting
            ' the tail right. A value larger than the last stored one is appended.
            If i > 1 Then
                For k = 1 To i - 1
                    If NUMS1(k) = TMP Then
                        TMP = 0
                        Exit For
                    End If
                    If NUMS1(k) > TMP Then
                        For JJ = i - 1 To k Step -1
                            NUMS1(JJ + 1) = NUMS1(JJ)
                        Next
                        NUMS1(k) = TMP
                        Exit For
                    Else
                        If k = i - 1 And TMP > NUMS1(k) Then
                            NUMS1(k + 1) = TMP
                        End If
                    End If
                Next
                If TMP <> 0 Then
                    i += 1
                End If
            Else
                NUMS1(1) = TMP
                i += 1
            End If
        Next

        i = 1
        NUMS2(0) = s2.intCRLTMAX

        ' Builds the same sorted, duplicate-free list for s2.
        For j = 1 To s2.intCRLTMAX
            Select Case SFlg
                Case Is = 1
                    '先生
                    TMP = s2.CRLT(j).intT
                Case Is = 2
                    'かもok
                    TMP = s2.CRLT(j).intL
                Case Is = 3
                    TMP = s2.CRLT(j).intC
                Case Is = 4
                    '教室
                    TMP = s2.CRLT(j).intR
            End Select

            If i > 1 Then
                For k = 1 To i - 1
                    If NUMS2(k) = TMP Then
                        TMP = 0
                        Exit For
                    End If
                    If NUMS2(k) > TMP Then
                        For JJ = i - 1 To k Step -1
                            NUMS2(JJ + 1) = NUMS2(JJ)
                        Next
                        NUMS2(k) = TMP
                        Exit For
                    Else
                        If k = i - 1 And TMP > NUMS2(k) Then
                            NUMS2(k + 1) = TMP
                        End If
                    End If
                Next
                If TMP <> 0 Then
                    i += 1
                End If
            Else
                NUMS2(1) = TMP
                i += 1
            End If
        Next

        kensa = 0

        ' Comparison runs over slots 1 up to the smaller entry count plus one, so the shorter list
        ' always reaches an unfilled zero slot.
        If NUMS1(0) > NUMS2(0) Then
            i = NUMS2(0) + 1
        Else
            i = NUMS1(0) + 1
        End If
        ' Both values set: a larger s1 value gives 1, a smaller gives 0, and equal values
        ' continue. Only s1 set gives 1, so a list that is a prefix of the other comes first. Only
        ' s2 set gives 0. Neither set means the lists are equal, and the higher intNum comes
        ' later. Example: s1 {5,3} sorts to 3,5 and s2 {7,3} to 3,7; slot 1 ties and slot 2 has 5
        ' < 7, so the result is 0.
        For j = 1 To i
            If NUMS1(j) > 0 Then
                If NUMS2(j) > 0 Then
                    If NUMS1(j) > NUMS2(j) Then
                        kensa = 1
                        Exit For
                    Else
                        If NUMS1(j) < NUMS2(j) Then
                            Exit For
                        End If
                    End If
                Else
                    If NUMS1(j) > 0 Then
                        kensa = 1
                        Exit For
                    Else
                        Exit For
                    End If

                End If
            Else
                If NUMS2(j) = 0 Then
                    If s2.intNum < s1.intNum Then
                        kensa = 1
                        Exit For
                    Else
                        Exit For
                    End If
                Else
                    Exit For
                End If
            End If
        Next

        Return kensa
    End Function
    ''' <summary>
    ''' Returns an empty string when CC is outside 1 to gintClass. Otherwise the first line is ｸﾗｽ:
    ''' plus the trimmed name and the second is the 担任 line from strZoku3, or 担任設定なし. One line each
    ''' follows for school type, strZoku1 and the holiday-class flag when present.
    ''' </summary>
    Function fstrCCOpt(ByRef CC As Integer)
        fstrCCOpt = ""
        If CC <= 0 Or CC > gintClass Then
            Exit Function
        End If
        Dim strT As String
        Dim strO As String
        strT = ""
        If Class_Renamed(CC).strZoku3 <> "" Then
            strT = "担任 " & Trim(Class_Renamed(CC).strZoku3)
        End If

        ' strO starts as Nothing, which VB compares equal to an empty string, so the first
        ' optional line gets no break before it.
        If Class_Renamed(CC).strsCHOOL <> "" Then
            If strO <> "" Then strO = strO & vbCrLf
            strO = strO & "学校区分 " & Class_Renamed(CC).strsCHOOL.Trim
        End If

        If Class_Renamed(CC).strZoku1 <> "" Then
            If strO <> "" Then strO = strO & vbCrLf
            strO = strO & Class_Renamed(CC).strZoku1.Trim
        End If

        '休暇用クラス　追加
        If Class_Renamed(CC).intSpecialP > 0 Then
            If strO <> "" Then strO = strO & vbCrLf
            strO = strO & "休暇設定用クラス"
        End If

        ' The optional block gets a leading line break so it starts below the 担任 line. Example:
        ' class 1A with a teacher and a school type set yields three lines.
        If strO <> "" Then
            strO = vbCrLf & strO
        End If

        If strT = "" Then
            fstrCCOpt = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & "担任設定なし" & strO
        Else
            fstrCCOpt = "ｸﾗｽ:" & Trim(Class_Renamed(CC).strName) & vbCrLf & strT & strO
        End If

    End Function

    ''' <summary>
    ''' Gives 教室: plus the trimmed name, followed by 、同時収容数 and intLEN whenever intLEN differs from
    ''' 1. Returns an empty string for RR outside 1 to gintRoom.
    ''' </summary>
    Function fstrRROpt(ByRef RR As Integer)
        fstrRROpt = ""
        If RR <= 0 Or RR > gintRoom Then
            Exit Function
        End If

        Dim strS As String
        strS = ""
        If Room(RR).intLEN <> 1 Then
            strS = "同時収容数 " & Trim(Room(RR).intLEN)
        End If
        If strS = "" Then
            fstrRROpt = "教室:" & Trim(Room(RR).strName)
        Else
            fstrRROpt = "教室:" & Trim(Room(RR).strName) & "、" & strS
        End If
    End Function

    ''' <summary>
    ''' Gives 先生: plus the name. The next line joins the nonblank strZoku6, strZoku4 and strZoku5
    ''' and the 連続可 and 休憩不要 flags with 、, and each enabled limit or rule follows on its own line.
    ''' If the 、 group is empty, the first limit line directly follows the name line. Returns an
    ''' empty string for TT outside 1 to gintTeach.
    ''' </summary>
    Function fstrTTOpt(ByRef TT As Integer)
        fstrTTOpt = ""
        If TT <= 0 Or TT > gintTeach Then
            Exit Function
        End If

        Dim strS As String
        strS = ""
        If Trim(Teach(TT).strZoku6) <> "" Then
            If strS <> "" Then strS = strS & "、"
            strS = strS & Trim(Teach(TT).strZoku6)
        End If
        If Trim(Teach(TT).strZoku4) <> "" Then
            If strS <> "" Then strS = strS & "、"
            strS = strS & Trim(Teach(TT).strZoku4)
        End If
        If Trim(Teach(TT).strZoku5) <> "" Then
            If strS <> "" Then strS = strS & "、"
            strS = strS & Trim(Teach(TT).strZoku5)
        End If

        ' With Option Strict Off, the trimmed number string is converted back to a number for this
        ' comparison.
        If Trim(Teach(TT).optRENZOK) > 0 Then
            If strS <> "" Then strS = strS & "、"
            strS = strS & "連続可"
        End If
        If Trim(Teach(TT).opt1JKN) = 1 Then
            If strS <> "" Then strS = strS & "、"
            strS = strS & "休憩不要"
        End If
        If Teach(TT).optMAX > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "上限 " & Teach(TT).optMAX & "時間/日"
        End If
        If Teach(TT).optRENs > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "連続 " & Teach(TT).optRENs & "時間/日"
        End If
        ' This rule is shown when optRENBRK is zero, unlike the others, which need a positive
        ' value.
        If Teach(TT).optRENBRK = 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "昼休みで区切る"
        End If

        If Teach(TT).optNJKN > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "空き " & Teach(TT).optNJKN & "時間/日"
        End If
        If Teach(TT).opt1JKin > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "　禁制＝空き時間"
        End If
        If Teach(TT).optGOZEN > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "　午前に確保"
        End If
        If Teach(TT).optONAJ > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "同ｸﾗｽ２度なし"
        End If
        If Teach(TT).optTCLSRen > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "同ｸﾗｽ連続なし"
        End If

        If Teach(TT).optSameGakunen > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "違う学年連続なし"
        End If

        If Teach(TT).optSameSchool > 0 Then
            If strS <> "" Then strS = strS & vbCrLf
            strS = strS & "違う学校連続なし"
        End If

        If strS = "" Then
            fstrTTOpt = "先生:" & Trim(Teach(TT).strName)
        Else
            fstrTTOpt = "先生:" & Trim(Teach(TT).strName) & vbCrLf & strS
        End If

    End Function

End Module
