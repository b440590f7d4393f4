Option Strict Off
Option Explicit On

Module Define
    '共通の表と記録型

    '曜日×時限の表
    Public Structure tbl1416
        Public iNM(,) As Integer
        ''' <summary>
        ''' Starting from Nothing always yields a fresh zeroed grid of at least 15 by 17, so days 1
        ''' to 14 and periods 1 to 16 can be indexed directly.
        ''' </summary>
        Public Sub New(ByVal blnNew As Boolean)
            iNM = Nothing
            Initialize()
        End Sub
        ' 日数・時限数が標準(14,16)を超えるときは広げる。中身は残す
        Public Sub Initialize()
            iNM = fiNMFit(iNM)
        End Sub
    End Structure

    '基本の配置可能表（クラス・教室の iOPT も同じ型）
    Public Structure tblKihon
        Public NumberMatrix(,) As Integer
        Public Sub Initialize()
            NumberMatrix = fiNMFit(NumberMatrix)
        End Sub
    End Structure

    ''' <summary>
    ''' Upper bounds are the larger of 14 and gintDay, and the larger of 16 and gintHour. With 5
    ''' days and 6 periods the result is (14,16). An array that is already that large is returned as
    ''' it is, not copied.
    ''' </summary>
    Friend Function fiNMFit(ByVal inNM(,) As Integer) As Integer(,)
        Dim d As Integer = Math.Max(14, gintDay)
        Dim h As Integer = Math.Max(16, gintHour)
        If inNM IsNot Nothing AndAlso inNM.GetUpperBound(0) >= d AndAlso inNM.GetUpperBound(1) >= h Then Return inNM
        Dim wNM(d, h) As Integer
        ' Old values keep their positions in the new array, and the rest start at 0.
        If inNM IsNot Nothing Then
            For i As Integer = 0 To inNM.GetUpperBound(0)
                For j As Integer = 0 To inNM.GetUpperBound(1)
                    wNM(i, j) = inNM(i, j)
                Next
            Next
        End If
        Return wNM
    End Function

    'クラス・教室・科目・先生の組
    Public Structure tblCRLT
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
        ''' <summary>
        ''' Position of this row among all rows of the same lesson, numbered from 1 by sLessonSQSet.
        ''' </summary>
        Public intSQ As Integer
        Public jFlg() As Char '時間番号ごとの"○"
    End Structure

    '授業の１コマ
    Public Structure tblNKJH
        ''' <summary>
        ''' Lesson or choice number. sJPutPeriod sets it before the entry is stored in a cell.
        ''' </summary>
        Public intNum As Integer
        Public intKnum As Integer
        ''' <summary>
        ''' Entries next to each other with the same intJnum form one block for fBlockLen.
        ''' </summary>
        Public intJnum As Integer
        ''' <summary>
        ''' A value above 29 marks a choice, so cell entries for a lesson and a choice with the same
        ''' number are told apart.
        ''' </summary>
        Public intHOPT As Integer
    End Structure

    '授業（Sessions）と選択授業（Sentaku）
    Public Structure TblAllJYUGYO
        Public strName As String
        Public strName1 As String
        Public strName2 As String
        Public intNum As Integer
        ''' <summary>
        ''' Last entry index in intNKJH. fBlockLen never counts past it.
        ''' </summary>
        Public numMAX As Integer
        Public intCRLTMAX As Integer
        ''' <summary>
        ''' Plain lessons use row 0 only, while choices use rows 1 to intCRLTMAX.
        ''' </summary>
        Public CRLT() As tblCRLT
        Public intNKJH() As tblNKJH
        Public intDnum() As Integer
        Public intHnum() As Integer
        Public iOPT(,) As Integer
        Public intSpecialP As Integer
        Public AvailableDays() As Integer

        ''' <summary>
        ''' Only arrays that are still Nothing are allocated, so loaded data is kept. New arrays get
        ''' 41 rows and 33 entries, and iOPT gets the standard grid.
        ''' </summary>
        Public Sub Initialize()
            If CRLT Is Nothing Then ReDim CRLT(40)
            If intNKJH Is Nothing Then ReDim intNKJH(32)
            If intDnum Is Nothing Then ReDim intDnum(32)
            If intHnum Is Nothing Then ReDim intHnum(32)
            If iOPT Is Nothing Then iOPT = fiNMFit(Nothing)
        End Sub

        ' 一致する行（0以外の項目が等しい）を除く。残りの行数、一致なしは-2、行なしは-1
        Public Function RemoveCRLT(ByVal cos As tblCRLT) As SByte
            Dim i As Integer, n As Integer = 0, hit As Boolean = False
            ' Row 0 is never examined, and a count of 0 returns -1 with nothing changed.
            If CRLT Is Nothing OrElse intCRLTMAX <= 0 Then Return -1
            For i = 1 To intCRLTMAX
                ' A row matches when any one of its non-zero fields equals that field of cos, so a
                ' cos with only intR 5 removes every row in room 5. Kept rows are packed down from
                ' row 1 in their order.
                If (CRLT(i).intC <> 0 AndAlso CRLT(i).intC = cos.intC) OrElse (CRLT(i).intR <> 0 AndAlso CRLT(i).intR = cos.intR) OrElse
                   (CRLT(i).intL <> 0 AndAlso CRLT(i).intL = cos.intL) OrElse (CRLT(i).intT <> 0 AndAlso CRLT(i).intT = cos.intT) Then
                    hit = True
                Else
                    n += 1
                    CRLT(n) = CRLT(i)
                End If
            Next
            ' With no match, each kept row was copied onto itself, so the list is as before.
            If Not hit Then Return -2
            For i = n + 1 To intCRLTMAX
                CRLT(i) = New tblCRLT
            Next
            intCRLTMAX = n
            Return n
        End Function

        ' cos の項目が1の分類だけを残した写し
        Public Function RemoveCRLTIncludePAT(ByVal cos As tblCRLT) As TblAllJYUGYO
            Dim w As TblAllJYUGYO = tJYUGYOClones(Me)
            If w.CRLT IsNot Nothing Then
                ' Every row from 0 to the array's end is scaled, not just rows 1 to intCRLTMAX. A
                ' cos field of 0 clears that field and 1 keeps it.
                For i As Integer = 0 To w.CRLT.GetUpperBound(0)
                    w.CRLT(i).intC *= cos.intC
                    w.CRLT(i).intR *= cos.intR
                    w.CRLT(i).intL *= cos.intL
                    w.CRLT(i).intT *= cos.intT
                Next
            End If
            Return w
        End Function
    End Structure

    'クラス・教室・科目・先生の記録
    Public Structure tblClass
        Public strName As String
        Public strName1 As String
        Public strName2 As String
        Public intNum As Integer
        ''' <summary>
        ''' subMakeClassRoom sets this to the new class's own number.
        ''' </summary>
        Public intRoom As Integer
        Public intLEN As Integer
        ''' <summary>
        ''' Set by subColCset and the other colour routines from strZoku1, strZoku2 or the first
        ''' character of the name.
        ''' </summary>
        Public lngColor As Integer
        ''' <summary>
        ''' Year name. It is matched against YearNames for colour, and Set_tNen groups classes on
        ''' it.
        ''' </summary>
        Public strZoku1 As String
        ''' <summary>
        ''' Group name that subColLset and subColTset use to give lessons or teachers one shared
        ''' colour.
        ''' </summary>
        Public strZoku2 As String
        Public strZoku3 As String
        Public strZoku4 As String
        Public strZoku5 As String
        Public strZoku6 As String
        Public strsCHOOL As String
        Public iOPT As tblKihon
        Public intSpecialP As Integer
        Public int2PerDay As Integer
        Public optRENZOK As Integer
        Public opt1JKN As Integer
        Public optMAX As Integer
        Public optRENs As Integer
        Public optRENBRK As Integer
        Public optNJKN As Integer
        Public opt1JKin As Integer
        Public optGOZEN As Integer
        Public optONAJ As Integer
        Public optTCLSRen As Integer
        Public optSameGakunen As Integer
        Public optSameSchool As Integer

        Public Sub Initialize()
            iOPT.Initialize()
        End Sub
        Public Function Clones() As tblClass
            ' A structure copy would share iOPT's matrix, so the matrix is cloned here to let the
            ' copy be edited on its own. Strings cannot change, so the string fields need no copy.
            Clones = Me
            If iOPT.NumberMatrix IsNot Nothing Then Clones.iOPT.NumberMatrix = CType(iOPT.NumberMatrix.Clone, Integer(,))
        End Function
    End Structure

    '１コマ分の配置
    Public Structure tblINDH2020
        ''' <summary>
        ''' Number of entries in IntNKJH_AR. sCellPut fills slots 1 to this count and leaves slot 0
        ''' unused.
        ''' </summary>
        Public IntNumZero As Integer
        Public IntNKJH_AR() As tblNKJH
    End Structure

    'クラス・教室・科目・先生ごとの曜日×時限の配置
    Public Structure tblIn2020
        ''' <summary>
        ''' Indexed by day and then by period.
        ''' </summary>
        Public DDHH()() As tblINDH2020
        Public Sub Initialize()
            ' The array is kept as it is only when both the day array and day 0's period array are
            ' long enough. Lengths 15 and 17 pass at the defaults.
            If DDHH IsNot Nothing AndAlso DDHH.Length > Math.Max(14, gintDay) AndAlso DDHH(0).Length > Math.Max(16, gintHour) Then Exit Sub
            Dim w(Math.Max(14, gintDay))() As tblINDH2020
            For d As Integer = 0 To w.GetUpperBound(0)
                ' Each new cell gets slots 0 to 10. Since slot 0 is unused, sCellPut stores at
                ' most 10 entries per cell.
                w(d) = New tblINDH2020(Math.Max(16, gintHour)) {}
                For h As Integer = 0 To w(d).GetUpperBound(0)
                    If DDHH IsNot Nothing AndAlso d < DDHH.Length AndAlso h < DDHH(d).Length Then
                        ' Existing cells are copied as values, and their entry arrays carry over
                        ' with them.
                        w(d)(h) = DDHH(d)(h)
                    Else
                        ReDim w(d)(h).IntNKJH_AR(10)
                    End If
                Next
            Next
            DDHH = w
        End Sub
        Public Function Clones() As tblIn2020
            Clones = New tblIn2020
            If DDHH Is Nothing Then Exit Function
            ReDim Clones.DDHH(DDHH.GetUpperBound(0))
            For d As Integer = 0 To DDHH.GetUpperBound(0)
                ' Array.Clone copies only the cells, whose entry arrays would still be shared, so
                ' each entry array is cloned as well.
                Clones.DDHH(d) = CType(DDHH(d).Clone, tblINDH2020())
                For h As Integer = 0 To DDHH(d).GetUpperBound(0)
                    If DDHH(d)(h).IntNKJH_AR IsNot Nothing Then Clones.DDHH(d)(h).IntNKJH_AR = CType(DDHH(d)(h).IntNKJH_AR.Clone, tblNKJH())
                Next
            Next
        End Function
    End Structure

    '学事オプション・印刷する授業の指定
    Public Structure tblOptFLG
        Public iNum As Integer
        Public iJUN As Integer
        Public FLG As Integer
    End Structure

    '--- 共通の変数 ---
    Public BackFLG, ChoiceCount, cutCFLG, cutJFLG, cutLFLG, cutRFLG, cutSAFLG, cutSFLG As Integer
    Public cutTFLG, F_Int_LimitAlwaysViewUI, F_Int_LimitDHType, gcurPoint, gflgDO, gintABC, GintAfter_CLAB, GintAfter_TEAB As Integer
    Public gintAIRENDO, gintAtoBMAX, gintCHUDAN, gintClass, gintClassMASK, gintCores, gintDAME As Integer
    Public GintFileState, gintFontRatio, gintFontRatiov2, gintFRAME, gintGuideFLG, gintGuideMSG, gintGuideMSGB, gintGuideNum As Integer
    Public gintHiruyasumi, gintIdoSel, gintJOHOV, gintKOMA, gintLCNT, gintLesson, gintLessonMASK As Integer
    Public gintLSPCNT, gintModeFLG, GintMoveWithXButtonWheel, gintNIDOBI, gintNOKORI, gintNOKORISJ, GintNoOverHiruyasumi, gintNoTndm As Integer
    Public gintObiDay, gintObiHour, gintObiMax, gintObiStart, gintOBIFLG, gintONAJI, gintONAJIJS, gintONAJIJSEN As Integer
    Public gintOPT1JKI, gintOPT1JKN, gintOPTAfterCLMAX, gintOPTAfterTEMAX, gintOPTCHO, gintOPTDbl, gintOPTDBLV, gintOPTGOZEN As Integer
    Public gintOPTKamMAX, gintOPTMAdd, gintOPTMC, gintOPTMdbl, gintOPTML, gintOPTMR, gintOPTMSAdd, gintOPTMT As Integer
    Public gintOPTMAX, gintOPTREN, gintOPTRENBRK, gintOPTYOKO, gintOSIDASI, gintOSIDASIRoom, gintRENDO, gintResolution As Integer
    Public gintRoom, gintSaveAuto, gintSEIGEN, gintSenClsflg, gintSenflg, gintSIKO, gintSINTYOK, gintSMASK As Integer
    Public GIntSortTypeOfNokori, gintSPv3, gintSSName, gintSWide, gintTCLSRen, gintTeach, gintTeachMASK, gintTEIAN As Integer
    Public gintTEIANColor, gintTEIANV, GintTiltWheel, gintTryLIMIT, gintUpdateFlg, giRecentNumber, giRecentNumMAX, gSPFlg As Integer
    Public gSPFlg2, gSPFlgDG, gSPFlgS, JyugyoYSize, LastSessionIndex, MojFLGC, MojFLGL, MojFLGR As Integer
    Public MojFLGT, pC1416FLG, pL1416FLG, pR1416FLG, pT1416FLG, popCINDEX, popJINDEX, popLINDEX As Integer
    Public popRINDEX, popSAINDEX, popSINDEX, popTINDEX, popSENNO, RyakFLGC, RyakFLGL, RyakFLGR As Integer
    Public RyakFLGT, SentakYSize, SViewFLG, TenaAflg, TenaFLG, TenaVFLGC, TenaVFLGL, TenaVFLGR As Integer
    Public TenaVFLGT, TeianYSize, TesuCNT, ViewNFont, ViewSXPic, ViewSYPic As Integer
    Public ViewXpC, ViewXpC2, ViewXpL, ViewXpL2, ViewXpR, ViewXpR2, ViewXpS, ViewXpT As Integer
    Public ViewXpT2, ViewXpT3, ViewXpT3V, ViewXpTK, ViewXpTV, ViewXpV, ViewXpVT, ViewXFC As Integer
    Public ViewXFC2, ViewXFL, ViewXFL2, ViewXFR, ViewXFR2, ViewXFS, ViewXFT, ViewXFT2 As Integer
    Public ViewXFT3, ViewXFT3V, ViewXFTK, ViewXFTV, ViewXFV, ViewXFVT, ViewYpC, ViewYpC2 As Integer
    Public ViewYpL, ViewYpL2, ViewYpR, ViewYpR2, ViewYpS, ViewYpT, ViewYpT2, ViewYpT3 As Integer
    Public ViewYpT3V, ViewYpTK, ViewYpTV, ViewYpV, ViewYpVT, ViewYFC, ViewYFC2, ViewYFL As Integer
    Public ViewYFL2, ViewYFR, ViewYFR2, ViewYFS, ViewYFT, ViewYFT2, ViewYFT3, ViewYFT3V As Integer
    Public ViewYFTK, ViewYFTV, ViewYFV, ViewYFVT As Integer
    Public gstrDataFileName, gstrDataPathName, gstrDESTPATH, gstrGetFile, gstrGetPath, GSTRLHRname, GstrNameOfHelpP, gstrOptionSettei As String
    Public gstrOptReg, gstrSavePath, gstrUsrID, gstrAplPath, printEnd, printErr, printErr2, SchoolFlag As String
    Public TempFileN As String
    Public gintDay As Integer = 5, gintHour As Integer = 6 '起動時の週（５日・６時限）。ファイルを開くとその値になる
    Public GintNEN_MAX As Integer = 6 '学年名（YearNames）を使う学年の上限
    Public GBolTextFile As Boolean = True
    Public F_Bol_LimitAll As Boolean
    Public F_CRLT_LimitDHCRLT As tblCRLT
    Public GSngSysFntHRatio As Single
    Public gintKihon As tblKihon
    Public gintMASK, TenaWK1, Tenawk2, TenaARI As tbl1416
    Public gintobiNum(16, 17) As Integer
    Public gintObiFD(6), gintObiFH(6), gintObiGD(6) As Integer
    Public gstrObiFL(6), gstrObiGL(6) As String
    Public gintGakujiOpt(18) As tblOptFLG
    Public SAViewFLG(6) As Integer
    Public gstrGuideMES(20) As String
    Public gstrAtoB(100, 2) As String
    Public gintOPTKam(3, 100), gintOPTAfterCLs(3, 100), gintOPTAfterTEs(3, 100), wkAfterCLTEs(,) As Integer
    Public Tjikan(,) As Integer
    Public TenatblV() As Integer
    ''' <summary>
    ''' gstrColor holds the group names used by the colour routines in slots 1 to 32. glngColorTBL
    ''' has slots 0 to 32.
    ''' </summary>
    Public gstrYOUBI(14), YearNames(19), gstrColor(32), gstrNumABC(26) As String
    ''' <summary>
    ''' glngNENColor(j) is the colour for YearNames(j).
    ''' </summary>
    Public glngNENColor(19), glngColorTBL(32) As Integer
    Public gstrDay(14), gstrPrintDATE(14), gstrCSVDATE(14), gstrHour(16) As String
    '学年・組の名前（数字、漢数字、英字）
    Public gstrNumNM() As String = {"０", "１", "２", "３", "４", "５", "６", "７", "８", "９", "１０", "１１", "１２", "１３", "１４", "１５", "１６", "１７", "１８", "１９", "２０"}
    Public gstrNumGN() As String = {"〇", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十", "十一", "十二", "十三", "十四", "十五", "十六", "十七", "十八", "十九", "二十"}
    ''' <summary>
    ''' Index 0 of each name array holds the zero form, so grade or class N reads index N directly,
    ''' up to 20.
    ''' </summary>
    Public gstrNumAB() As String = {"Ｚ", "Ａ", "Ｂ", "Ｃ", "Ｄ", "Ｅ", "Ｆ", "Ｇ", "Ｈ", "Ｉ", "Ｊ", "Ｋ", "Ｌ", "Ｍ", "Ｎ", "Ｏ", "Ｐ", "Ｑ", "Ｒ", "Ｓ", "Ｔ"}

    ''' <summary>
    ''' Real entries start at 1 and slot 0 is kept blank. gintClass, gintRoom, gintLesson and
    ''' gintTeach hold the counts.
    ''' </summary>
    Public Class_Renamed(), Room(), Lesson(), Teach() As tblClass
    ''' <summary>
    ''' These are numbered like the tblClass arrays and the intC, intR, intL and intT fields of
    ''' tblCRLT. sJPutPeriod writes lesson entries into them.
    ''' </summary>
    Public InClass2020(), InRoom2020(), InLesson2020(), InTeach2020() As tblIn2020
    ''' <summary>
    ''' Sessions is scanned from 0 to LastSessionIndex, and Sentaku up to ChoiceCount.
    ''' </summary>
    Public Sessions(), Sentaku() As TblAllJYUGYO
    Public popClass As tblClass
    Public popInClass As tblIn2020

    Public ClsO(63), SinG(7), SinK(7) As Image
    Public PictIcnDrg, PictIcnMou, CurBring As Cursor
    Public CURico As Icon
    Public PBrush As Brush
    Public PPen As Pen
    Public PRCHelp As Process
    Public PINFHelp As ProcessStartInfo

End Module
