' Loads the program's saved preferences from the registry into module-level globals and reports
' the licence check result. It runs the licence check first, then reads the base "OPTION" section.
' Next it turns the special flags and the two pop menu items on or off by user count, then lets a
' numbered "OPTION" profile override part of the base values. Option Strict Off is what allows the
' String results of GetSetting to be assigned straight to the integer globals.
Option Strict Off
Option Explicit On

Partial Module MainAndSub
    '使用者情報
    ''' <summary>
    ''' Loads the saved options from the "jalroMexT" registry key into globals and returns the
    ''' licence check result, with 6 reported as 0. gintHour, gstrUserID and MdiParentForm.Instance
    ''' must be set before the call. Under On Error Resume Next, a failing read or conversion is
    ''' skipped and that global keeps its earlier value.
    ''' </summary>
    Public Function fiRegCheck() As Integer
        ' Any failing line, such as a non-numeric registry value or an unset
        ' MdiParentForm.Instance, is skipped and execution continues with the next line.
        On Error Resume Next

        ' The result is held in the function's return variable so the code-6 check further down
        ' can read it. If LicRegCheck itself raises, the assignment is skipped and the function
        ' returns its default of 0.
        fiRegCheck = LicRegCheck()

        ' GetSetting's default argument is a String, so 1 is passed as "1" and converted back to
        ' an integer on assignment when the key is missing.
        gintItteFLG = GetSetting("jalroMexT", "USER", "ITTE", 1) '#786
        gintItteView = GetSetting("jalroMexT", "OPTION", "ITTEVIEW", 0) '右上にいって印字
        gintSaveAuto = GetSetting("jalroMexT", "OPTION", "SAVEAUTO", 3) '終了及び印刷時に自動保存
        ' When no path is stored, the default is a file in the current user's Desktop folder.
        gstrSavePath = GetSetting("jalroMexT", "OPTION", "SAVEPATH", System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "自動バックアップ.idex")) '自動保存のパス
        GIntSortTypeOfNokori = GetSetting("jalroMexT", "OPTION", "NOKORITYPE", 0) '残時間の順序
        gintSIKO = GetSetting("jalroMexT", "OPTION", "SIKO", 4)
        gintABC = GetSetting("jalroMexT", "OPTION", "ABC", 0)
        gintNoTndm = GetSetting("jalroMexT", "OPTION", "NOTNDM", 0)
        GintNoOverHiruyasumi = GetSetting("jalroMexT", "OPTION", "NOOVHIRUYASUMI", 0)
        gintONAJI = GetSetting("jalroMexT", "OPTION", "ONAJI", 1)
        gintONAJIJS = GetSetting("jalroMexT", "OPTION", "ONAJIJS", 0)
        gintONAJIJSEN = GetSetting("jalroMexT", "OPTION", "ONAJIJSEN", 0)
        gintOPTMAX = GetSetting("jalroMexT", "OPTION", "OPTMAX", -5)
        gintOPTREN = GetSetting("jalroMexT", "OPTION", "OPTREN", -4)
        gintOPTRENBRK = GetSetting("jalroMexT", "OPTION", "OPTRENBRK", 0)
        gintOPTDBLV = GetSetting("jalroMexT", "OPTION", "OPTDBLV", 0)
        gintOPTGOZEN = GetSetting("jalroMexT", "OPTION", "OPTGOZEN", 0)
        gintOPTYOKO = GetSetting("jalroMexT", "OPTION", "OPTYOKO", 0)
        gintRENDO = GetSetting("jalroMexT", "OPTION", "RENDO", 0)
        gintAIRENDO = GetSetting("jalroMexT", "OPTION", "AIRENDO", 1)
        gintOBIFLG = GetSetting("jalroMexT", "OPTION", "OBIFLG", -4)
        gintOSIDASI = GetSetting("jalroMexT", "OPTION", "OSIDASI", 1)
        gintOSIDASIRoom = GetSetting("jalroMexT", "OPTION", "OSIDASIR", 1)
        gintTEIAN = GetSetting("jalroMexT", "OPTION", "TEIAN", 0)
        gintOPTCHO = GetSetting("jalroMexT", "OPTION", "OPTCHOU", 0)
        gintTryLIMIT = GetSetting("jalroMexT", "OPTION", "OPTTRYLIMIT", 5)
        gintTEIANV = GetSetting("jalroMexT", "OPTION", "TEIANV", 1)
        gintSINTYOK = GetSetting("jalroMexT", "OPTION", "SINTYOK", 1)
        gintOPT1JKN = GetSetting("jalroMexT", "OPTION", "OPT1JKN", 0)
        gintOPT1JKI = GetSetting("jalroMexT", "OPTION", "OPT1JKI", 1)
        gintJOHOV = GetSetting("jalroMexT", "OPTION", "JOHOV", 1)
        gintNIDOBI = GetSetting("jalroMexT", "OPTION", "NIDOBI", 1)
        gintTEIANColor = GetSetting("jalroMexT", "OPTION", "OPTTEICOLOR", 0)
        gintLCNT = GetSetting("jalroMexT", "OPTION", "OPTLCNT", 0)
        gintLSPCNT = GetSetting("jalroMexT", "OPTION", "OPTLSPCNT", 1)
        gintSSName = GetSetting("jalroMexT", "OPTION", "SSName", -1)
        gintGuideMSG = GetSetting("jalroMexT", "OPTION", "GUIDEMSG", 0)
        gintGuideMSGB = GetSetting("jalroMexT", "OPTION", "GUIDEMSGB", 0)
        gintTCLSRen = GetSetting("jalroMexT", "OPTION", "OPTTCLSREN", 0)

        ' CInt makes the conversion explicit here; the implicit conversion on the other lines
        ' gives the same result.
        GintMoveWithXButtonWheel = CInt(GetSetting("jalroMexT", "OPTION", "MXButtonW", 0))
        GintTiltWheel = CInt(GetSetting("jalroMexT", "OPTION", "TiltWheel", 0))

        ' Falls back to gstrUserID, so that global must already hold a value when no OID key
        ' exists.
        gstrUsrID = GetSetting("jalroMexT", "OPTION", "OID", gstrUserID)

        ' Stored special flags take effect only when gintUsers is 5. For any other count the flags
        ' are forced to 0 and both pop menu items are hidden, whatever the registry holds.
        If gintUsers = 5 Then
            gSPFlg = GetSetting("jalroMexT", "OPTION", "GSPFLG", 0)
            gSPFlg2 = GetSetting("jalroMexT", "OPTION", "GSPFLG2", 0)
            gSPFlgS = GetSetting("jalroMexT", "OPTION", "GSPFLGS", 0)
            gSPFlgDG = GetSetting("jalroMexT", "OPTION", "GSPFLGDG", 0)
            gintIdoSel = GetSetting("jalroMexT", "OPTION", "IDOSEL", 0)
            gintSPv3 = GetSetting("jalroMexT", "OPTION", "SPv3", 0)
            gintSWide = GetSetting("jalroMexT", "OPTION", "SWIDE", 0)
            gintClassMASK = GetSetting("jalroMexT", "OPTION", "OPTMASKC", 0)
            gintLessonMASK = GetSetting("jalroMexT", "OPTION", "OPTMASKL", 0)
            MdiParentForm.Instance.pop1Kakikae.Visible = True
            MdiParentForm.Instance.pop2Kakikae.Visible = True
        Else
            gSPFlg = 0
            gSPFlg2 = 0
            gSPFlgS = 0
            gSPFlgDG = 0
            gintIdoSel = 0
            gintSPv3 = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            MdiParentForm.Instance.pop1Kakikae.Visible = False
            MdiParentForm.Instance.pop2Kakikae.Visible = False
        End If

        TenaVFLGC = GetSetting("jalroMexT", "OPTION", "TenaVFLGC", 1)
        TenaVFLGR = GetSetting("jalroMexT", "OPTION", "TenaVFLGR", 0)
        TenaVFLGL = GetSetting("jalroMexT", "OPTION", "TenaVFLGL", 0)
        TenaVFLGT = GetSetting("jalroMexT", "OPTION", "TenaVFLGT", 1)
        ' OPTMASK is stored as a string and passed through fstriNMExpand before it reaches
        ' gintMASK. Its default is therefore the string "0", not a number.
        gintMASK = fstriNMExpand(GetSetting("jalroMexT", "OPTION", "OPTMASK", "0"))
        gintTeachMASK = GetSetting("jalroMexT", "OPTION", "OPTMASKT", 0)
        gintSMASK = GetSetting("jalroMexT", "OPTION", "SMASK", 0)
        gintSEIGEN = GetSetting("jalroMexT", "OPTION", "SEIGEN", 300)
        gintHiruyasumi = GetSetting("jalroMexT", "USER", "HIRUYASUMI", 4)
        ' Clamps the stored value below gintHour. For example, with gintHour = 4 a stored 4
        ' becomes 0 and a stored 3 is kept. This is why gintHour must be set first.
        If gintHiruyasumi >= gintHour Then gintHiruyasumi = 0

        Dim i3 As Integer

        ' Entries 1 to 6 are reset to 1 on every call, overwriting any earlier view state.
        For i3 = 1 To 6
            SAViewFLG(i3) = 1
        Next i3

        SAViewFLG(0) = 5 '生徒データはView Only

        ' When no path is stored, the default is the process's current directory at the time of
        ' the call.
        gstrAplPath = GetSetting("jalroMexT", "USER", "AplPath", CurDir())
        ' Ensures a trailing backslash so file names can be appended directly; for example
        ' "C:\Data" becomes "C:\Data\".
        If Right(gstrAplPath, 1) <> "\" Then gstrAplPath = gstrAplPath & "\"

        ' All settings above have been read by this point regardless of the licence result, so
        ' code 6 never stops the loading.
        If fiRegCheck = 6 Then
            'パスの有効性チェックにより書き換えを行なった場合
            fiRegCheck = 0   '正常終了扱い
        End If

        ' ReDim without Preserve discards earlier contents and leaves each print table with
        ' elements 0 and 1.
        ReDim WKPrnTable(1)
        ReDim WKPrnTableC(1)
        ReDim WKPrnTableT(1)

        ' gstrOptReg names the profile section to read, "OPTION" followed by its value. "4" is
        ' redirected to the previous profile and written back, so the next start reads that
        ' profile directly. For example, a stored previous value of "2" makes the section
        ' "OPTION2".
        gstrOptReg = GetSetting("jalroMexT", "USER", "gstrOptReg", "0")
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting("jalroMexT", "USER", "gstrPRVOptReg", "0") '前回のオプション
            SaveSetting("jalroMexT", "USER", "gstrOptReg", gstrOptReg)
        End If

        ' Each profile read defaults to the value just loaded from the base section, so keys
        ' missing from the profile keep their base values. OPTMASK and OSIDASIR are the
        ' exceptions: they fall back to fixed defaults ("0" and 1) instead.
        If gstrOptReg <> "0" Then
            gintSIKO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "SIKO", gintSIKO)
            gintONAJI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJI", gintONAJI)
            gintONAJIJS = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)
            gintONAJIJSEN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
            gintABC = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "ABC", gintABC)
            gintOPTMAX = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
            gintOPTREN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
            gintOPTRENBRK = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
            gintOPT1JKN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
            gintOPT1JKI = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
            gintOPTGOZEN = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
            gintTCLSRen = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)
            gintOPTYOKO = GetSetting("jalroMexT", "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)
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
        End If

        ' These mouse options are read only from the base "OPTION" section after the profile
        ' block, so no profile can change them.
        gintOPTMAdd = GetSetting("jalroMexT", "OPTION", "OPTMAdd", 1)
        gintOPTMSAdd = GetSetting("jalroMexT", "OPTION", "OPTMSAdd", 1)
        gintOPTDbl = GetSetting("jalroMexT", "OPTION", "OPTDbl", 1)
        gintOPTMdbl = GetSetting("jalroMexT", "OPTION", "OPTMdbl", 1)
        gintOPTMC = GetSetting("jalroMexT", "OPTION", "OPTMC", 1)
        gintOPTMR = GetSetting("jalroMexT", "OPTION", "OPTMR", 1)
        gintOPTML = GetSetting("jalroMexT", "OPTION", "OPTML", 1)
        gintOPTMT = GetSetting("jalroMexT", "OPTION", "OPTMT", 1)

        ' Switches error trapping back to normal, so errors raised after this point are no longer
        ' silently skipped.
        On Error GoTo 0

    End Function

End Module
