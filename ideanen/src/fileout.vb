' Holds the timetable program's file and settings helpers: file dialogs set up per purpose, a
' loader that fills the shared class, lesson, teacher, selection and slot tables from a timetable
' file, and routines that read and write print and user options through the Visual Basic registry
' settings. A load runs subGetNewFile on gstrDESTPATH. A text file is read in fixed order: a
' header, class records, then sections found by the markers LDATA:, TDATA:, SDATA: and KDATA:,
' with subStarChg advancing a progress picture between sections. Availability masks are
' 96-character strings of 12 groups of 8 slots, built by fstrAstrMake from gintDMAX and gintHMAX,
' so those maxima must be set before any blank mask is filled. FunstrYobi and FunstrJigen turn a
' slot number from 1 to 96 into its weekday and period labels.
Option Strict Off
Option Explicit On
Module fileout
    '以下，ファイル入出力，設定関係の処理関数

    Public gstrUserSuu As String

    ''' <summary>
    ''' Selector codes for fstrGetPathName: 0 picks a fixed-name file and returns only its folder, 1
    ''' opens a timetable file, 11 asks for a save name, and 19 asks for a text output name.
    ''' </summary>
    Public Const gconstFileoutTypeV3 As Short = 0 'v3形式（class001）
    Public Const gconstFileoutOpen As Short = 1 '現行の形式（??????.ide）

    ''' <summary>
    ''' fstrGetPathName has no case for 2, so passing it shows no dialog.
    ''' </summary>
    Public Const gconstFileoutTypeNe As Short = 2 '作成中？

    Public Const gconstFileoutSaveAs As Short = 11 '上書き型保存
    Public Const gconstFilePrint As Short = 19

    Public Const gconstFileoutOk As Short = 101
    Public Const gconstFileoutCancel As Short = 102

    ''' <summary>
    ''' Each filter is a description and a pattern joined by '|', as the dialogs' Filter property
    ''' expects. Several filters are chained with a further '|', as the open case does, and
    ''' '*.idex;*.ide' matches either extension.
    ''' </summary>
    Public Const gconstFileoutFilter0 As String = "すべてのファイル (*.*)|*.*"
    Public Const gconstFileoutFilter1 As String = "時間割データ (*.idd)|*.idd"
    Public Const gconstFileoutFilter2 As String = "時間割データ (*.ide)|*.ide"
    Public Const gconstFileoutFilter20 As String = "時間割データ (*.idex)|*.idex"
    Public Const gconstFileoutFilter200 As String = "時間割データ (*.idex;*.ide)|*.idex;*.ide"
    Public Const gconstFileoutFilter3 As String = "年間実績データ (*.idj)|*.idj"
    Public Const gconstFileoutFilter4 As String = "テキスト(CSV)形式データ (*.txt)|*.txt"
    Public Const gconstFileoutFilter5 As String = "年間計画データ (*.idn)|*.idn"

    ''' <summary>
    ''' Full path of the file subGetNewFile loads; the loader clears it when a text file fails to
    ''' read.
    ''' </summary>
    Public gstrDESTPATH As String      '出力先パス


    Public gstrDataFileName As String  '出力先ファイル名

    Public gstrTEMP As String

    Private tempKOMA() As tblJYUGYOidd

    '表示ステイタスバーのアニメーション表示
    Sub subStarChg()
        ' Static, so the frame index survives between calls; it steps 1 to 8, then 0, cycling over
        ' image indices 0 to 8.
        Static ic As Short
        ' The bitmap is made once, sized to the picture box's client area, and each later call
        ' draws onto that same image.
        If frmMsg.Pict1.Image Is Nothing Then frmMsg.Pict1.Image = New Bitmap(frmMsg.Pict1.ClientRectangle.Width, frmMsg.Pict1.ClientRectangle.Height)
        ic = ic + 1
        If ic > 8 Then ic = 0
        Using g As Graphics = Graphics.FromImage(frmMsg.Pict1.Image)
            frmMsg.ImageList1.Draw(g, 0, 0, ic)
        End Using
        ' Refresh forces an immediate repaint, so each call shows the new frame even while the
        ' caller keeps working.
        frmMsg.Refresh()
    End Sub

    'ファイルの名を返す関数
    Public Function fstrGetPathName(ByRef intSEL As Short) As String
        Dim strPATH As String
        Select Case intSEL

            Case gconstFileoutTypeV3
                fmdiSt.cdlgMdiOpen.Title = "Ｖ３形式ファイル(CLASS001)を指定"
                fmdiSt.cdlgMdiSave.Title = "Ｖ３形式ファイル(CLASS001)を指定"
                ' The V3 case preselects the fixed name CLASS001 with an any-file filter and no
                ' default extension, so the name is used as typed.
                fmdiSt.cdlgMdiOpen.FileName = "CLASS001"
                fmdiSt.cdlgMdiSave.FileName = "CLASS001"
                fmdiSt.cdlgMdiOpen.DefaultExt = ""
                fmdiSt.cdlgMdiSave.DefaultExt = ""
                fmdiSt.cdlgMdiOpen.Filter = gconstFileoutFilter0
                fmdiSt.cdlgMdiSave.Filter = gconstFileoutFilter0
                fmdiSt.cdlgMdiOpen.CheckFileExists = True
                fmdiSt.cdlgMdiOpen.CheckPathExists = True
                fmdiSt.cdlgMdiOpen.ShowReadOnly = False
                On Error GoTo subGetPathNameError
                ' Cancel is routed to the error label, giving an empty result.
                If fmdiSt.cdlgMdiOpen.ShowDialog() = Windows.Forms.DialogResult.Cancel Then GoTo subGetPathNameError
                fmdiSt.cdlgMdiSave.FileName = fmdiSt.cdlgMdiOpen.FileName
                strPATH = fmdiSt.cdlgMdiOpen.FileName
                ' Characters are stripped back to the last "\" or "/", leaving the folder with its
                ' trailing separator. A path that has neither is cut to 2 characters.
                Do Until Len(strPATH) <= 2 Or Right(strPATH, 1) = "\" Or Right(strPATH, 1) = "/"
                    strPATH = Left(strPATH, Len(strPATH) - 1)
                Loop

            Case gconstFileoutOpen
                fmdiSt.cdlgMdiOpen.Title = "時間割データファイルを指定してください"
                fmdiSt.cdlgMdiSave.Title = "時間割データファイルを指定してください"
                fmdiSt.cdlgMdiOpen.FileName = ""
                fmdiSt.cdlgMdiSave.FileName = ""
                fmdiSt.cdlgMdiOpen.DefaultExt = ".ide"
                fmdiSt.cdlgMdiSave.DefaultExt = ".ide"
                fmdiSt.cdlgMdiOpen.Filter = gconstFileoutFilter2 & "|" & gconstFileoutFilter1
                fmdiSt.cdlgMdiSave.Filter = gconstFileoutFilter2 & "|" & gconstFileoutFilter1
                fmdiSt.cdlgMdiOpen.CheckFileExists = True
                fmdiSt.cdlgMdiOpen.CheckPathExists = True
                fmdiSt.cdlgMdiOpen.ShowReadOnly = False
                On Error GoTo subGetPathNameError
                ' The result of ShowDialog is not tested here; the returned path is whatever
                ' FileName holds afterwards, and it was cleared above.
                fmdiSt.cdlgMdiOpen.ShowDialog()
                fmdiSt.cdlgMdiSave.FileName = fmdiSt.cdlgMdiOpen.FileName
                strPATH = fmdiSt.cdlgMdiOpen.FileName

            Case gconstFileoutSaveAs
                fmdiSt.cdlgMdiOpen.Title = "保存先の時間割データファイル名を指定（入力）"
                fmdiSt.cdlgMdiSave.Title = "保存先の時間割データファイル名を指定（入力）"
                fmdiSt.cdlgMdiOpen.FileName = ""
                fmdiSt.cdlgMdiSave.FileName = ""
                fmdiSt.cdlgMdiOpen.DefaultExt = ".idd"
                fmdiSt.cdlgMdiSave.DefaultExt = ".idd"
                fmdiSt.cdlgMdiOpen.Filter = gconstFileoutFilter1
                fmdiSt.cdlgMdiSave.Filter = gconstFileoutFilter1
                fmdiSt.cdlgMdiOpen.CheckFileExists = False
                fmdiSt.cdlgMdiOpen.CheckPathExists = False
                fmdiSt.cdlgMdiOpen.ShowReadOnly = False
                fmdiSt.cdlgMdiSave.OverwritePrompt = True
                On Error GoTo subGetPathNameError
                fmdiSt.cdlgMdiSave.ShowDialog()
                fmdiSt.cdlgMdiOpen.FileName = fmdiSt.cdlgMdiSave.FileName
                strPATH = fmdiSt.cdlgMdiOpen.FileName

            ' Unlike the open and save-as cases, this case does not reset FileName, so the name
            ' last chosen in either dialog is offered again.
            Case gconstFilePrint
                fmdiSt.cdlgMdiOpen.Title = "出力先のファイル名を指定（入力）"
                fmdiSt.cdlgMdiSave.Title = "出力先のファイル名を指定（入力）"
                fmdiSt.cdlgMdiOpen.DefaultExt = ".txt"
                fmdiSt.cdlgMdiSave.DefaultExt = ".txt"
                fmdiSt.cdlgMdiOpen.Filter = gconstFileoutFilter4
                fmdiSt.cdlgMdiSave.Filter = gconstFileoutFilter4
                fmdiSt.cdlgMdiOpen.CheckFileExists = False
                fmdiSt.cdlgMdiOpen.CheckPathExists = False
                fmdiSt.cdlgMdiOpen.ShowReadOnly = False
                fmdiSt.cdlgMdiSave.OverwritePrompt = True
                On Error GoTo subGetPathNameError
                If fmdiSt.cdlgMdiSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then GoTo subGetPathNameError
                fmdiSt.cdlgMdiOpen.FileName = fmdiSt.cdlgMdiSave.FileName
                strPATH = fmdiSt.cdlgMdiOpen.FileName

        End Select

        On Error GoTo 0
        fstrGetPathName = strPATH
        Exit Function

subGetPathNameError:

        On Error GoTo 0
        fstrGetPathName = ""
        Exit Function
    End Function


    '新しいファイルを読み込む
    Public Sub subGetNewFile()
        Dim ibyou As Short
        Dim isyuk As Short
        Dim strINPUT As String
        Dim strOBIN As String, strCLTR As String
        Dim i As Short, k As Short, ibi As Short, j As Short
        Dim ib As Short, icl As Short
        Dim strVER As String
        Dim strJikanY As String
        Dim iy As Short
        strVER = ""
        strJikanY = ""
        strINPUT = ""
        strOBIN = ""

        Call basFileN.initWrk()

        If StrComp(Microsoft.VisualBasic.Right("    " & gstrDESTPATH, 4), ".ide", CompareMethod.Text) = 0 _
            OrElse StrComp(Microsoft.VisualBasic.Right("    " & gstrDESTPATH, 5), ".idex", CompareMethod.Text) = 0 Then
            IDEFLG = 1 'iDEファイルの読み込み
            isyuk = FunGetIdeFileJ(gstrDESTPATH)
            ibi = 0
            ' Slots whose character in class 0's mask is '1' are numbered in order: gintobiNum
            ' maps slot to ordinal (0 if closed), and gintNumobi maps ordinal back to slot. For a
            ' mask starting '1011', slots 1, 3 and 4 get ordinals 1, 2 and 3, gintNumobi(1..3) =
            ' 1, 3, 4, and obiMAX is 3 over those four slots. Clearing gintNumobi(ib) on each pass
            ' never wipes an entry already set, because an ordinal never exceeds its slot, so
            ' every entry above obiMAX ends as 0.
            For ib = 1 To 96
                gintNumobi(ib) = 0

                If Mid$(ClassCLTR(0).strOPT, ib, 1) = "1" Then
                    ibi = ibi + 1
                    gintobiNum(ib) = ibi
                    gintNumobi(ibi) = ib
                Else
                    gintobiNum(ib) = 0
                End If
            Next
            obiMAX = ibi
            Exit Sub

        Else
            IDEFLG = 0
            strCLTR = gstrDESTPATH
            k = FreeFile()

            ' The file is opened before the error handler is armed, so a failure to open does not
            ' reach the message below.
            FileOpen(k, strCLTR, OpenMode.Input)
            On Error GoTo subGetNewFileError
            ' The header is 14 fields in fixed order; ibyou and isyuk are used only to raise
            ' gintHMAX and gintDMAX, and ibyou is reused later as a loop counter.
            Input(k, gintJIKAN)     'ＧINTJIKANは常に０
            Input(k, gintKEKKA)
            Input(k, ibyou)
            Input(k, isyuk)
            Input(k, gintKMAX)
            Input(k, gintNOKORI)
            Input(k, strINPUT)
            Input(k, gintCMAX)
            Input(k, gintLMAX)
            Input(k, gintTMAX)
            Input(k, gintJMAX)
            Input(k, gintSMAX)
            Input(k, gintShiko)
            Input(k, gintOption1)

            ' The maxima only grow: a file with smaller values than those already set keeps the
            ' larger ones.
            If ibyou > gintHMAX Then gintHMAX = ibyou
            If isyuk > gintDMAX Then gintDMAX = isyuk

            ReDim KOMA(gintKMAX)

            ' gintJIKAN must be 0 and both maxima nonzero; otherwise the raised error lands in the
            ' handler and the load is abandoned with the format message.
            If gintJIKAN <> 0 Or gintDMAX = 0 Or gintHMAX = 0 Then Err.Raise(vbObjectError + 1050, "時間割データの読み込み", "ファイルの形式が異なります", "help.Hlp")

            For i = 1 To 20
                Input(k, gintOptSetKamoku(1, i))
                Input(k, gintOptSetKamoku(2, i))
            Next
            ' The twelve gintYOBI entries are stored interleaved: the file order is YOBI(1),
            ' YOBI(7), YOBI(2), YOBI(8) and so on, up to YOBI(6), YOBI(12).
            For i = 1 To 6
                Input(k, gintYOBI(i))
                Input(k, gintYOBI(i + 6))
            Next

            ' KOMA is given 16000 entries here, replacing the earlier size. The slot loop later
            ' tests growth against gintKMAX from the header, not this bound. The first time it
            ' passes that count, the array is cut to gintKMAX + 100 with Preserve.
            ReDim KOMA(16000)

            ' One field is read and discarded before the class records; unlike the later sections,
            ' no marker is matched here.
            Input(k, strINPUT)
            gintCNumMAX = 0

            If gintCMAX > 0 Then    'Mod Start 14/08/21 ゼロは起こさない
                ' Records run from 0 to gintCMAX inclusive, so gintCMAX + 1 are read; each is a
                ' name, a mask, a number, EXR and a count.
                For icl = 0 To gintCMAX
                    Input(k, ClassCLTR(icl).strName)
                    Input(k, strCLTR)
                    Input(k, ClassCLTR(icl).intNum)
                    Input(k, ClassCLTR(icl).intEXR)
                    Input(k, ClassCLTR(icl).intCount)

                    ' A blank mask, empty or 96 spaces, is replaced by fstrAstrMake's default,
                    ' which relies on gintDMAX and gintHMAX having been read from the header
                    ' first.
                    If strCLTR = "" Or strCLTR = Space(96) Then 'Mod Start 14/08/31
                        ClassCLTR(icl).strOPT = fstrAstrMake("")
                    Else
                        ClassCLTR(icl).strOPT = CType(strCLTR, Char())
                    End If

                    ' gintCNumMAX ends as the largest class number, which bounds the lesson and
                    ' selection references below.
                    If gintCNumMAX < ClassCLTR(icl).intNum Then gintCNumMAX = ClassCLTR(icl).intNum
                Next
            Else
                ' With no class count, class 0 still gets a default mask, because the slot map at
                ' the end reads ClassCLTR(0).strOPT.
                ClassCLTR(0).strOPT = fstrAstrMake("")
            End If

            subStarChg()

            Input(k, strINPUT)    'LDATA
            ' Fields are skipped until the LDATA: marker, so extra trailing fields in the previous
            ' section do not shift the lesson records. If the marker is missing, the loop stops at
            ' end of file and the next Input raises an error into the handler.
            While strINPUT <> "LDATA:" And EOF(k) = False
                Input(k, strINPUT)
            End While

            gintLNumMAX = 0           'Mod Start 16/01/16

            If gintLMAX > 0 Then        '0起こしをやめる
                For ibyou = 0 To gintLMAX

                    Input(k, LessonCLTR(ibyou).strName)

                    Input(k, strCLTR)
                    Input(k, LessonCLTR(ibyou).intNum)
                    Input(k, LessonCLTR(ibyou).intEXR)
                    Input(k, LessonCLTR(ibyou).intCount)
                    If strCLTR = "" Or strCLTR = Space(96) Then 'Mod Start 14/08/31
                        LessonCLTR(ibyou).strOPT = fstrAstrMake("")
                    Else
                        LessonCLTR(ibyou).strOPT = CType(strCLTR, Char())
                    End If

                    ' A lesson's EXR above the highest class number read is reset to 0, which
                    ' needs the class section to have been read first.
                    If LessonCLTR(ibyou).intEXR > gintCNumMAX Then LessonCLTR(ibyou).intEXR = 0 'Add Start 16/01/16
                    If gintLNumMAX < LessonCLTR(ibyou).intNum Then gintLNumMAX = LessonCLTR(ibyou).intNum
                Next
            Else
                LessonCLTR(0).strOPT = fstrAstrMake("")
            End If

            subStarChg()

            Input(k, strINPUT)    'TDATA
            While strINPUT <> "TDATA:" And EOF(k) = False
                Input(k, strINPUT)
            End While

            gintTNumMAX = 0           'Mod Start 16/01/16
            If gintTMAX > 0 Then        '0起こしをやめる
                For ibyou = 0 To gintTMAX
                    Input(k, TeachCLTR(ibyou).strName)
                    Input(k, strCLTR)
                    Input(k, TeachCLTR(ibyou).intNum)
                    Input(k, TeachCLTR(ibyou).intEXR)
                    Input(k, TeachCLTR(ibyou).intCount)
                    If strCLTR = "" Or strCLTR = Space(96) Then 'Mod Start 14/08/31
                        TeachCLTR(ibyou).strOPT = fstrAstrMake("")
                    Else
                        TeachCLTR(ibyou).strOPT = CType(strCLTR, Char())
                    End If

                    If gintTNumMAX < TeachCLTR(ibyou).intNum Then gintTNumMAX = TeachCLTR(ibyou).intNum
                Next
            Else
                TeachCLTR(0).strOPT = fstrAstrMake("")
            End If

            subStarChg()

            Input(k, strINPUT)    'SDATA
            While strINPUT <> "SDATA:" And EOF(k) = False
                Input(k, strINPUT)
            End While

            gintSNumMAX = 0        'Mod Start 01/16
            If gintSMAX > 0 Then        '0起こしをやめる
                For ibyou = 0 To gintSMAX
                    Input(k, Sentakuidd(ibyou).strName)
                    ' Selection masks are read as stored; unlike the other sections, no default is
                    ' supplied for a blank one.
                    Input(k, Sentakuidd(ibyou).strOPT)
                    Input(k, Sentakuidd(ibyou).intNum)
                    Input(k, Sentakuidd(ibyou).intCount)
                    Input(k, Sentakuidd(ibyou).intTimes)
                    Input(k, Sentakuidd(ibyou).intCLTMAX)

                    If gintSNumMAX < Sentakuidd(ibyou).intNum Then gintSNumMAX = Sentakuidd(ibyou).intNum
                    ' Each 'S' in the mask starts a block of intCount slots: its position goes
                    ' into intHnum and the scan jumps past the rest of the block. With intCount 2
                    ' and S at slots 1, 2 and 5, intHnum(1) = 1, slot 2 is skipped, and intHnum(2)
                    ' = 5.
                    If CType(Sentakuidd(ibyou).strOPT, String) <> "" Then

                        icl = 0
                        For j = 1 To 96

                            If Mid$(CType(Sentakuidd(ibyou).strOPT, String), j, 1) = "S" Then
                                icl = icl + 1
                                Sentakuidd(ibyou).intHnum(icl) = j
                                j = j + Sentakuidd(ibyou).intCount - 1
                            End If
                        Next
                    End If

                    ' Each member triple names a class, a lesson and a teacher; a number above the
                    ' largest read in its own section is set to 0.
                    If Sentakuidd(ibyou).intCLTMAX > 0 Then 'Mod Start 01/16
                        For iy = 1 To Sentakuidd(ibyou).intCLTMAX
                            Input(k, Sentakuidd(ibyou).intCnum(iy))
                            Input(k, Sentakuidd(ibyou).intLnum(iy))
                            Input(k, Sentakuidd(ibyou).intTnum(iy))
                            If (Sentakuidd(ibyou).intCnum(iy)) > gintCNumMAX Then Sentakuidd(ibyou).intCnum(iy) = 0
                            If (Sentakuidd(ibyou).intLnum(iy)) > gintLNumMAX Then Sentakuidd(ibyou).intLnum(iy) = 0
                            If (Sentakuidd(ibyou).intTnum(iy)) > gintTNumMAX Then Sentakuidd(ibyou).intTnum(iy) = 0

                        Next
                    End If

                Next
            End If

            subStarChg()

            Input(k, strINPUT)    'KDATA
            While strINPUT <> "KDATA:" And EOF(k) = False
                Input(k, strINPUT)
            End While

            ' Slot records of eight fields are read until end of file. A record is kept only when
            ' class, lesson and teacher are all nonzero; otherwise i stays put and the next record
            ' overwrites it. With three records where the second has teacher 0, KOMA(1) and
            ' KOMA(2) hold the first and third, and gintKMAX becomes 2. When the header count is
            ' 0, this section is not read.
            If gintKMAX > 0 Then
                i = 1
                Do Until EOF(k)
                    Input(k, KOMA(i).intType)
                    Input(k, KOMA(i).intNum)
                    Input(k, KOMA(i).intCount)
                    Input(k, KOMA(i).intErrCNT)

                    Input(k, KOMA(i).intCnum)
                    Input(k, KOMA(i).intLnum)
                    Input(k, KOMA(i).intTnum)
                    Input(k, KOMA(i).intHnum)
                    If KOMA(i).intTnum <> 0 And KOMA(i).intCnum <> 0 And KOMA(i).intLnum <> 0 Then
                        i = i + 1

                        If i > gintKMAX Then
                            gintKMAX = gintKMAX + 100
                            ReDim Preserve KOMA(gintKMAX)
                        End If
                    End If

                Loop
                gintKMAX = i - 1
            End If

            subStarChg()

            FileClose(k)

            ib = 0
            ' Same slot map as in the .ide branch, built after the file is closed.
            For i = 1 To 96
                gintNumobi(i) = 0
                If Mid$(ClassCLTR(0).strOPT, i, 1) = "1" Then
                    ib = ib + 1
                    gintobiNum(i) = ib
                    gintNumobi(ib) = i
                Else
                    gintobiNum(i) = 0
                End If
            Next
            obiMAX = ib

            GC.Collect()

            Exit Sub

' Any read or format error ends here: the progress form is hidden and the message shown, then
' gstrDESTPATH is cleared and the file closed. Tables filled before the failure keep what was
' read.
subGetNewFileError:
            Err.Clear()
            frmMsg.Hide()
            MsgBox("データファイルが読み込めません．時間割データ以外のファイルを指定したか、ファイルの内容が壊れています", MsgBoxStyle.Critical, "時間割ファイル読み込みエラー")
            Resume subGetNewFileEnd
subGetNewFileEnd:
            gstrDESTPATH = ""
            FileClose(k)
            Exit Sub
        End If

    End Sub

    '文字列の任意のパターンを、任意のパターンに置き換える
    Public Function gfstrChangeChr(ByRef strINString As String, ByRef strSrc As String, ByRef strDest As String) As String
        Dim i As Short
        Dim intL As Short
        gfstrChangeChr = ""
        intL = Len(strSrc)
        If Len(strINString) < Len(strSrc) Or intL = 0 Then
            gfstrChangeChr = strINString
            Exit Function
        End If

        For i = 1 To Len(strINString)
            If Mid$(strINString, i, intL) = strSrc Then
                gfstrChangeChr = gfstrChangeChr & strDest
                i = i + intL - 1
            Else
                gfstrChangeChr = gfstrChangeChr & Mid$(strINString, i, 1)
            End If
        Next
    End Function

    '印刷設定などをデフォルト値にセットする。
    Public Sub subGetReg()
        gstrRFontName = GetSetting(appName:="ideanen", Section:="print", Key:="FontName", [Default]:="ＭＳ Ｐゴシック")

        gintRFontSize = GetSetting(appName:="ideanen", Section:="Print", Key:="FontSize", [Default]:="10")
        gstrRFontBold = GetSetting(appName:="ideanen", Section:="Print", Key:="FontBold", [Default]:=CStr(False))
        gstrRFontItalic = GetSetting(appName:="ideanen", Section:="Print", Key:="FontItalic", [Default]:=CStr(False))
        gstrRFontStrike = GetSetting(appName:="ideanen", Section:="Print", Key:="FontStrike", [Default]:=CStr(False))
        gstrRFontLine = GetSetting(appName:="ideanen", Section:="Print", Key:="FontLine", [Default]:=CStr(False))

        gintRPriterTateyo = GetSetting(appName:="ideanen", Section:="Print", Key:="YOffset", [Default]:="10")
        gintRPriterYokoyo = GetSetting(appName:="ideanen", Section:="Print", Key:="XOffset", [Default]:="15")

        'ユーザー登録
        gstrUserID = GetSetting(appName:="ideaai2020", Section:="User", Key:="ID", [Default]:="")


        gflgHyoji = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="Hyoji", [Default]:="0"))
        gflgKyositu = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="Kyositu", [Default]:="0"))
        gflgSentaku = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="Sentaku", [Default]:="0"))
        gintOption2 = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="onajiHi", [Default]:="0"))
        gintOption3 = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="itiniti", [Default]:="0"))
        gintOption4 = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="kankaku", [Default]:="0"))

        ' Tena, Obiflg, Senflg, Tateflg and Letters are read here but are not written by
        ' subSetPrinterReg, and neither is the user ID.
        gintTENA = CShort(GetSetting(appName:="ideanen", Section:="User", Key:="Tena", [Default]:="2"))
        gintObiflg = CShort(GetSetting(appName:="ideanen", Section:="Print", Key:="Obiflg", [Default]:="0"))
        gintSenflg = CShort(GetSetting(appName:="ideanen", Section:="Print", Key:="Senflg", [Default]:="0"))
        gintTateFlg = CShort(GetSetting(appName:="ideanen", Section:="Print", Key:="Tateflg", [Default]:="0"))
        gintLetters = CShort(GetSetting(appName:="ideanen", Section:="Print", Key:="Letters", [Default]:="3"))
    End Sub
    ''' <summary>
    ''' Writes back the print and user options that subGetReg reads, under the same sections and
    ''' keys. On Error Resume Next lets each later save go ahead after one fails, and Err.Clear
    ''' leaves no error behind for the caller.
    ''' </summary>
    Public Sub subSetPrinterReg()
        On Error Resume Next
        SaveSetting(appName:="ideanen", Section:="print", Key:="FontName", Setting:=gstrRFontName)
        SaveSetting(appName:="ideanen", Section:="Print", Key:="FontSize", Setting:=CStr(gintRFontSize))
        SaveSetting(appName:="ideanen", Section:="Print", Key:="FontBold", Setting:=gstrRFontBold)
        SaveSetting(appName:="ideanen", Section:="Print", Key:="FontItalic", Setting:=gstrRFontItalic)
        SaveSetting(appName:="ideanen", Section:="Print", Key:="FontStrike", Setting:=gstrRFontStrike)
        SaveSetting(appName:="ideanen", Section:="Print", Key:="FontLine", Setting:=gstrRFontLine)

        SaveSetting(appName:="ideanen", Section:="Print", Key:="YOffset", Setting:=CStr(gintRPriterTateyo))
        SaveSetting(appName:="ideanen", Section:="Print", Key:="XOffset", Setting:=CStr(gintRPriterYokoyo))
        SaveSetting(appName:="ideanen", Section:="User", Key:="Hyoji", Setting:=CStr(gflgHyoji))
        SaveSetting(appName:="ideanen", Section:="User", Key:="Kyositu", Setting:=CStr(gflgKyositu))
        SaveSetting(appName:="ideanen", Section:="User", Key:="Sentaku", Setting:=CStr(gflgSentaku))
        SaveSetting(appName:="ideanen", Section:="User", Key:="onajiHi", Setting:=CStr(gintOption2))
        SaveSetting(appName:="ideanen", Section:="User", Key:="itiniti", Setting:=CStr(gintOption3))
        SaveSetting(appName:="ideanen", Section:="User", Key:="kankaku", Setting:=CStr(gintOption4))
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Opens the PDF guide in the application folder, or brings a window already showing it to the
    ''' front. Any error during the search or the start is caught and reported with a message, and
    ''' PRCHelp is cleared.
    ''' </summary>
    Public Sub subHELPOpen(ByRef Cnt As Control, ByVal iD As Object)
        Try
            If IO.File.Exists(gstrAplPath & "\詳細ガイド.pdf") = False Then
                MsgBox("ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。")
            Else
                ' A viewer window is matched by the remembered process name and a title containing
                ' the guide's file name; the first match is activated and nothing new is started.
                ' With no name remembered, the search is skipped.
                If GstrNameOfHelpP <> "" Then
                    Dim Myps() As Process = Process.GetProcessesByName(GstrNameOfHelpP)
                    For i As Integer = 0 To Myps.Length - 1
                        If Myps(i).MainWindowTitle.Contains("詳細ガイド.pdf") Then
                            Call AppActivate(Myps(i).Id)
                            Exit Sub
                        End If
                    Next

                End If
                PRCHelp = New Process
                PINFHelp = New ProcessStartInfo(gstrAplPath & "\詳細ガイド.pdf")
                PINFHelp.WindowStyle = ProcessWindowStyle.Normal
                PRCHelp.StartInfo = PINFHelp
                PRCHelp.Start()
                ' The viewer's process name is remembered in the registry so a later call can find
                ' the open window. ProcessName throws when no running process is tied to the start
                ' (the guide went to a viewer already open, or it has ended): the guide is open all the same.
                Try
                    GstrNameOfHelpP = PRCHelp.ProcessName
                    SaveSetting(appName:="ideanen", Section:="USER", Key:="NameOfHelp", Setting:=GstrNameOfHelpP)
                Catch ex As InvalidOperationException
                End Try
            End If
        Catch ex As Exception
            PRCHelp = Nothing
            MsgBox("ヘルプを開けませんでした。実行中にエラーが発生しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Normalises a mask to 96 characters of '0' and '1'. The input is padded with spaces or cut to
    ''' 96, and each '0' or '1' is kept. Any other character becomes '1' when its group (1 to 12, 8
    ''' slots each) is within gintDMAX and its place in the group is within gintHMAX, else '0'. With
    ''' gintDMAX 5, gintHMAX 6 and an empty input, groups 1 to 5 read '11111100' and groups 6 to 12
    ''' are all '0'.
    ''' </summary>
    Public Function fstrAstrMake(ByRef INpstr As String) As String
        Dim ibi As Short, ido As Short
        Dim ireturn As Short
        Dim strreturn As String
        Dim strIN As String

        'Mod Start 16/03/04
        ireturn = 0
        strreturn = ""

        strIN = Microsoft.VisualBasic.Left(INpstr & StrDup(96, " "), 96)

        For ibi = 1 To 12
            For ido = 1 To 8
                ireturn = ireturn + 1
                If Mid$(strIN, ireturn, 1) = "1" Or Mid$(strIN, ireturn, 1) = "0" Then
                    strreturn = strreturn & Mid$(strIN, ireturn, 1)
                Else
                    If ibi <= gintDMAX And ido <= gintHMAX Then
                        strreturn = strreturn & "1"
                    Else
                        strreturn = strreturn & "0"
                    End If
                End If
            Next ido
        Next ibi
        fstrAstrMake = strreturn
    End Function

    'hh時限目の曜日と、その重複数を求める
    Public Function FunstrYobi(ByVal hh As Short) As String
        Dim ii As Short
        Dim i As Short
        Dim j As Short

        j = 0
        ii = hh - 1
        ii = Int(ii / 8) + 1
        For i = 1 To ii
            If gintYOBI(ii) = gintYOBI(i) Then j = j + 1
        Next
        FunstrYobi = ""
        Select Case gintYOBI(ii)
            Case Is = 0
                FunstrYobi = "月曜日"

            Case Is = 1
                FunstrYobi = "火曜日"

            Case Is = 2
                FunstrYobi = "水曜日"

            Case Is = 3
                FunstrYobi = "木曜日"

            Case Is = 4
                FunstrYobi = "金曜日"

            Case Is = 5
                FunstrYobi = "土曜日"

            Case Is = 6
                FunstrYobi = "日曜日"

            Case Else 'あらかじめ決めた時間割への対応
                FunstrYobi = "   "

        End Select
        If j > 1 Then
            FunstrYobi = Left(FunstrYobi, 2) & "(" & Trim(Str(j)) & ")"
        End If
    End Function
    '時限の表記
    Public Function FunstrJigen(ByVal hh As Short) As String
        FunstrJigen = ""
        Select Case hh Mod 8
            Case Is = 0
                FunstrJigen = "８時限"

            Case Is = 1
                FunstrJigen = "１時限"

            Case Is = 2
                FunstrJigen = "２時限"

            Case Is = 3
                FunstrJigen = "３時限"

            Case Is = 4
                FunstrJigen = "４時限"

            Case Is = 5
                FunstrJigen = "５時限"

            Case Is = 6
                FunstrJigen = "６時限"

            Case Is = 7
                FunstrJigen = "７時限"

            Case Else 'あらかじめ決めた時間割への対応
                FunstrJigen = "－時限"

        End Select
    End Function
End Module
