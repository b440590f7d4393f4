' Reads and writes program state for names and option presets. It builds a display name for a
' Sentaku entry from the Lesson names of its matching CRLT rows, collapses repeated values in a
' four-slot selection array, and finds intL or intC values from Sessions or from Sentaku rows. It
' also moves the gstrAtoB pair table and the option globals to and from the registry through
' GetSetting and SaveSetting under the "jalroMexT" application. Most routines read module-level
' globals, so Sentaku, Sessions, Lesson and limits such as gintTeach must be filled before they
' are called. Loading an option preset also copies it into the plain "OPTION" section.
Option Strict Off
Option Explicit On

Partial Module MainAndSub
    ''' <summary>
    ''' Returns the trimmed strName of Sentaku(SS) unless a name mode and a filter are set. In that
    ''' case it joins with "、" the Lesson names of the CRLT rows of that entry whose jFlg has "○" at
    ''' position Jnum and whose intT, intC or intR equals the filter. Only one filter applies per
    ''' call, tried in order TT, CC, RR. A filter counts only when it lies between 1 and gintTeach,
    ''' gintClass or gintRoom, so an out-of-range TT falls through to CC. gintSSName 1, 2 and 3 pick
    ''' strName, strName1 and strName2.
    ''' </summary>
    Function fstrSSName(ByRef SS As Integer, ByRef Jnum As Integer, ByRef TT As Integer, ByRef CC As Integer, ByRef RR As Integer) As String
        fstrSSName = Trim(Sentaku(SS).strName)
        Dim L As Integer
        Dim wSName As String = Nothing
        ' With no name mode, no Jnum position, or all three filters at zero or below, the default
        ' strName set above is returned.
        If gintSSName <= 0 Or Jnum <= 0 Or (TT <= 0 And CC <= 0 And RR <= 0) Then Exit Function
        Dim wName As String = ""

        ' Rows run from 1 to intCRLTMAX. Mid takes the Jnum-th character of jFlg, so a Jnum beyond
        ' its length yields an empty string and the row is skipped.
        For i As Integer = 1 To Sentaku(SS).intCRLTMAX
            If Mid(Sentaku(SS).CRLT(i).jFlg, Jnum, 1) = "○" Then
                If TT > 0 And TT <= gintTeach Then
                    If TT = Sentaku(SS).CRLT(i).intT Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                wSName = Trim(Lesson(L).strName)
                            Case 2
                                wSName = Trim(Lesson(L).strName1)
                            Case 3
                                wSName = Trim(Lesson(L).strName2)
                        End Select
                        ' A name already present anywhere in the joined text, even as part of a
                        ' longer name, is not added again: with wName "AB", a row named "A" is
                        ' skipped while "C" gives "AB、C".
                        If wName = "" Then
                            wName = wSName
                        ElseIf InStr(1, wName, Trim(wSName)) <= 0 Then
                            wName = wName & "、" & wSName
                        End If
                    End If
                ElseIf CC > 0 And CC <= gintClass Then
                    If CC = Sentaku(SS).CRLT(i).intC Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                wSName = Trim(Lesson(L).strName)
                            Case 2
                                wSName = Trim(Lesson(L).strName1)
                            Case 3
                                wSName = Trim(Lesson(L).strName2)
                        End Select
                        If wName = "" Then
                            wName = wSName
                        ElseIf InStr(1, wName, Trim(wSName)) <= 0 Then
                            wName = wName & "、" & wSName
                        End If
                    End If
                ElseIf RR > 0 And RR <= gintRoom Then
                    If RR = Sentaku(SS).CRLT(i).intR Then
                        L = Sentaku(SS).CRLT(i).intL
                        Select Case gintSSName
                            Case 1
                                wSName = Trim(Lesson(L).strName)
                            Case 2
                                wSName = Trim(Lesson(L).strName1)
                            Case 3
                                wSName = Trim(Lesson(L).strName2)
                        End Select
                        If wName = "" Then
                            wName = wSName
                        ElseIf InStr(1, wName, Trim(wSName)) <= 0 Then
                            wName = wName & "、" & wSName
                        End If
                    End If
                End If
            End If
        Next i
        ' When no row matched, the trimmed strName set at the start stays the result.
        If wName <> "" Then fstrSSName = wName

    End Function

    ''' <summary>
    ''' Removes repeated positive values from slots 1 to 4 of intFlg and stores in slot 0 the number
    ''' of distinct positive values. Each slot with a positive value is counted, and every other
    ''' slot holding the same value is set to 0, so later copies are already zero when the loop
    ''' reaches them. Example: slots 1 to 4 holding 3, 5, 3, 0 become 3, 5, 0, 0, with slot 0 set to
    ''' 2. intFlg is late bound and must accept indexes 0 to 4.
    ''' </summary>
    Sub sDBLCheck(ByRef intFlg As Object)
        'intFlg = 選択講座２重認識チェック
        On Error Resume Next
        '１講座を複数回選択(認識)するのは問題！！
        Dim i As Integer
        Dim wDBLC As Integer
        Dim j As Integer

        ' Under On Error Resume Next, a failing element access or comparison skips only that
        ' statement and the loop goes on.
        j = 1
        wDBLC = 0
        Do While j <= 4
            If intFlg(j) > 0 Then
                wDBLC = wDBLC + 1
                For i = 1 To 4
                    If Not i = j Then
                        If intFlg(j) = intFlg(i) Then
                            intFlg(i) = 0
                        End If
                    End If
                Next i
            End If
            j = j + 1
        Loop
        ' Slot 0 is written only when its value differs from the count.
        If Not intFlg(0) = wDBLC Then
            intFlg(0) = wDBLC
        End If
    End Sub

    ''' <summary>
    ''' Loads the pairs written by sJIDSave: the count AtoBMAX (0 when absent, which leaves the
    ''' table empty), then keys strA1, strB1, strA2 and so on in section OPTJID. Row 0 and column 0
    ''' of gstrAtoB are not filled. The array is not resized, so AtoBMAX must not exceed its first
    ''' dimension.
    ''' </summary>
    Sub sJIDLoad()
        Dim JNum As Integer
        Dim JNUMs As String
        gintAtoBMAX = GetSetting("jalroMexT", "OPTJID", "AtoBMAX", 0)
        ' Clearing first sets every entry to Nothing, so pairs from an earlier load beyond the new
        ' count do not remain.
        Array.Clear(gstrAtoB, 0, gstrAtoB.Length)
        For JNum = 1 To gintAtoBMAX
            ' Trim turns the number into its text, giving key suffixes such as "1" and "2".
            JNUMs = Trim(JNum)
            gstrAtoB(JNum, 1) = GetSetting("jalroMexT", "OPTJID", "strA" & JNUMs, "")
            gstrAtoB(JNum, 2) = GetSetting("jalroMexT", "OPTJID", "strB" & JNUMs, "")
        Next JNum
    End Sub
    ''' <summary>
    ''' Writes the count and rows 1 to gintAtoBMAX of gstrAtoB into OPTJID, using the key names
    ''' sJIDLoad reads.
    ''' </summary>
    Sub sJIDSave()
        Dim JNum As Integer
        Dim JNUMs As String
        SaveSetting("jalroMexT", "OPTJID", "AtoBMAX", gintAtoBMAX)
        For JNum = 1 To gintAtoBMAX
            JNUMs = Trim(JNum)
            ' An entry that is Nothing is not written, so the registry keeps whatever that key
            ' held before. Keys above the new count stay in place, but sJIDLoad reads only up to
            ' AtoBMAX.
            If Not gstrAtoB(JNum, 1) Is Nothing Then SaveSetting("jalroMexT", "OPTJID", "strA" & JNUMs, gstrAtoB(JNum, 1))
            If Not gstrAtoB(JNum, 2) Is Nothing Then SaveSetting("jalroMexT", "OPTJID", "strB" & JNUMs, gstrAtoB(JNum, 2))
        Next JNum
    End Sub

    ''' <summary>
    ''' Returns an intL value, or 0 when nothing matches. With hOPT below 30 it reads row 0 of
    ''' Sessions(JJ) directly. Otherwise it scans the CRLT rows of Sentaku(JJ) flagged "○" at
    ''' position Jnum and returns the intL of the first row whose field chosen by CRLflg equals
    ''' iCRLNo: 1 compares intC, 2 compares intR and 4 compares intT. Any other CRLflg, or a JJ
    ''' outside 1 to LastSessionIndex or 1 to ChoiceCount, gives 0.
    ''' </summary>
    Function intLLgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        Dim i As Integer
        intLLgetin = 0
        If hOPT < 30 Then
            If JJ <= LastSessionIndex And JJ > 0 Then
                intLLgetin = Sessions(JJ).CRLT(0).intL
            End If
        Else
            If JJ <= ChoiceCount And JJ > 0 Then
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
                        Select Case CRLflg
                            Case 1
                                If Sentaku(JJ).CRLT(i).intC = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intLLgetin = Sentaku(JJ).CRLT(i).intL
                                    Exit Function
                                End If
                        End Select
                    End If
                Next i
            End If
        End If
    End Function
    ''' <summary>
    ''' Counterpart of intLLgetin that returns intC. It takes row 0 of Sessions(JJ) when hOPT is
    ''' below 30. Otherwise it takes the first flagged Sentaku row whose intR (CRLflg 2), intL (3)
    ''' or intT (4) equals iCRLNo. CRLflg 1 and other values match nothing, so 0 comes back, as it
    ''' does for an out-of-range JJ.
    ''' </summary>
    Function intCCgetin(ByRef JJ As Integer, ByRef hOPT As Object, ByRef Jnum As Integer, ByRef knum As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer) As Integer
        '授業の絶対クラス数(CC:通し番号)を検索(初期化対応)
        'CRLflg:=指定(2,3,4) CRLNO:=指定部分のＮｏ 
        Dim i As Integer
        intCCgetin = 0
        If hOPT < 30 Then
            If JJ <= LastSessionIndex And JJ > 0 Then
                intCCgetin = Sessions(JJ).CRLT(0).intC
            End If
        Else
            If JJ <= ChoiceCount And JJ > 0 Then
                For i = 1 To Sentaku(JJ).intCRLTMAX
                    If Mid(Sentaku(JJ).CRLT(i).jFlg, Jnum, 1) = "○" Then
                        Select Case CRLflg
                            Case 2
                                If Sentaku(JJ).CRLT(i).intR = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                            Case 3
                                If Sentaku(JJ).CRLT(i).intL = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                            Case 4
                                If Sentaku(JJ).CRLT(i).intT = iCRLNo Then
                                    intCCgetin = Sentaku(JJ).CRLT(i).intC
                                    Exit Function
                                End If
                        End Select
                    End If
                Next i
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes every option global to the preset section "OPTION" followed by gstrOptReg, one
    ''' registry value per key. Under Option Strict Off the numbers are stored as their text.
    ''' SetteiName is not written here, though subGetOptReg reads it.
    ''' </summary>
    Sub subSetOptReg()
        'OPTIONレジストリセット
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)  '同一科目を同時限に入れるな
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)  '同一科目を同時限に入れるな
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)  'JS/EN同一科目
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "ABC", gintABC)  'ABCクラスにわける
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm)  '同様科目時刻設定
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", GintNoOverHiruyasumi)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)
        gintMASK.Initialize()
        ' The mask array is stored as the single string made by fstriNMComp, and subGetOptReg
        ' turns it back with fstriNMExpand.
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMASK", fstriNMComp(gintMASK))
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "SMASK", gintSMASK)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        SaveSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
    End Sub

    ''' <summary>
    ''' Loads a preset from section "OPTION" followed by gstrOptReg, then makes it current by
    ''' copying the values into the plain "OPTION" section. Most reads pass the global's present
    ''' value as the default, so a key missing from the preset leaves that setting as it was.
    ''' </summary>
    Sub subGetOptReg()
        'OPTIONレジストリget
        gintSIKO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
        ' Each text read is converted to Integer on assignment, so stored text that is not a
        ' number raises a cast error.
        gintONAJI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)  '同一科目を同時限に入れるな
        gintONAJIJS = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)   '同一科目を同時限に入れるな->JSEN
        gintONAJIJSEN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)   '同一科目を同時限に入れるな->JSEN ON JS EN
        GintNoOverHiruyasumi = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "NOOVHIRUYASUMI", GintNoOverHiruyasumi)
        gintABC = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ABC", gintABC)  'ABCクラスにわける
        gintNoTndm = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "NOTNDM", gintNoTndm)   '同様科目時刻設定
        gintOPTMAX = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
        gintOPTREN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
        gintOPTRENBRK = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
        gintOPT1JKN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
        gintOPT1JKI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
        gintOPTGOZEN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
        gintTCLSRen = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
        gintOPTYOKO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)
        ' OPTMASK, OSIDASIR and SetteiName use fixed defaults instead: a missing mask expands from
        ' "0", a missing OSIDASIR becomes 1, and a missing name becomes an empty string.
        gintMASK = fstriNMExpand(GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMASK", "0"))
        gintTeachMASK = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
        gintSMASK = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SMASK", gintSMASK)
        gintOBIFLG = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)
        gintNIDOBI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)
        gintOSIDASI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
        gintOSIDASIRoom = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OSIDASIR", 1)
        gintTEIAN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
        gintOPTCHO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
        gintTryLIMIT = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        gstrOptionSettei = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SetteiName", "")

        ' The copy into the plain section covers each key except NOTNDM, NOOVHIRUYASUMI and
        ' SetteiName, which keep whatever that section already held.
        SaveSetting("jalroMexT", "OPTION", "SIKO", gintSIKO)
        SaveSetting("jalroMexT", "OPTION", "ONAJI", gintONAJI)  '同一科目を同時限に入れるな
        SaveSetting("jalroMexT", "OPTION", "ONAJIJS", gintONAJIJS)
        SaveSetting("jalroMexT", "OPTION", "ONAJIJSEN", gintONAJIJSEN)
        SaveSetting("jalroMexT", "OPTION", "ABC", gintABC)  'ABCクラスにわける
        SaveSetting("jalroMexT", "OPTION", "OPTMAX", gintOPTMAX)
        SaveSetting("jalroMexT", "OPTION", "OPTREN", gintOPTREN)
        SaveSetting("jalroMexT", "OPTION", "OPTRENBRK", gintOPTRENBRK)
        SaveSetting("jalroMexT", "OPTION", "OPT1JKN", gintOPT1JKN)
        SaveSetting("jalroMexT", "OPTION", "OPT1JKI", gintOPT1JKI)
        SaveSetting("jalroMexT", "OPTION", "OPTGOZEN", gintOPTGOZEN)
        SaveSetting("jalroMexT", "OPTION", "OPTTCLSREN", gintTCLSRen)
        SaveSetting("jalroMexT", "OPTION", "OPTYOKO", gintOPTYOKO)
        SaveSetting("jalroMexT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
        SaveSetting("jalroMexT", "OPTION", "OPTMASKT", gintTeachMASK)
        SaveSetting("jalroMexT", "OPTION", "SMASK", gintSMASK)
        SaveSetting("jalroMexT", "OPTION", "OBIFLG", gintOBIFLG)
        SaveSetting("jalroMexT", "OPTION", "NIDOBI", gintNIDOBI)
        SaveSetting("jalroMexT", "OPTION", "OSIDASI", gintOSIDASI)
        SaveSetting("jalroMexT", "OPTION", "OSIDASIR", gintOSIDASIRoom)
        SaveSetting("jalroMexT", "OPTION", "TEIAN", gintTEIAN)
        SaveSetting("jalroMexT", "OPTION", "OPTCHOU", gintOPTCHO)
        SaveSetting("jalroMexT", "OPTION", "OPTTRYLIMIT", gintTryLIMIT)

    End Sub

End Module
