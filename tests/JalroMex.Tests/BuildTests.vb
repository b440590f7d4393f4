Imports System.IO

' The start, the saved options, presets, menus, help and guide messages. Every test begins behind
' the licence check: it calls what Main runs after fiRegCheck.
Public Class BuildTests
    ''' <summary>
    ''' Removes every saved section under the test key so that each test starts from default
    ''' settings. DeleteSetting raises ArgumentException for a section that is not stored, and that
    ''' exception is ignored.
    ''' </summary>
    Private Sub ClearSettings()
        For Each sec As String In {"OPTION", "OPTION2", "USER", "OPTJID", "SIZE"}
            Try
                DeleteSetting("jalroMexT", sec)
            Catch ex As ArgumentException
            End Try
        Next
    End Sub

    <Fact>
    Public Sub LicenceCheckRefusesAndOptionsLoadBehindIt()
        ClearSettings()
        ' The saved lunch slot must lie below gintHour. With 6 hours, the default of 4 asserted
        ' below is kept.
        gintHour = 6
        ' Both checks return 0. The defaults asserted next come from the option load that runs
        ' behind the check.
        Assert.Equal(0, fiRegCheck())
        Assert.Equal(0, LicRegCheck())
        Assert.Equal(4, gintSIKO)
        Assert.Equal(4, gintHiruyasumi)
        Assert.Equal(1, ItteModosi.gintItteFLG)
        Assert.EndsWith("\", gstrAplPath)
        ' The licence manager and the release go through the same stand-in, which refuses.
        Assert.Single(MsgBoxes.Answer(Sub() Assert.False(LaunchActivator(True, "id key 1"))))
        Assert.Single(MsgBoxes.Answer(Sub() Assert.False(OptOutLicense())))
    End Sub

    ' A fresh copy of the program's globals, as at start, keeps the saved lunch slot and mask cells.
    <Fact>
    Public Sub SavedLunchSlotAndMaskHoldAtTheStartWeek()
        ClearSettings()
        gintDay = 5 : gintHour = 6
        ' The mask cells set here reach the new domain only as the text made by fstriNMComp.
        Dim t As New Define.tbl1416(True)
        t.iNM(1, 2) = 5 : t.iNM(3, 4) = 12
        ' Values cross between domains only through SetData and GetData. The callback must be
        ' Shared, because it runs in the other domain without this test object.
        Dim start = AppDomain.CreateDomain("start", Nothing, AppDomain.CurrentDomain.SetupInformation)
        start.SetData("mask", fstriNMComp(t))
        start.DoCallBack(AddressOf StartWithSavedOptions)
        ' 3 is the saved lunch slot, kept because it is below 6 hours; 5 and 12 are the two mask
        ' cells, read back from the saved text.
        Assert.Equal({3, 5, 12}, CType(start.GetData("read"), Integer()))
        AppDomain.Unload(start)
    End Sub

    ''' <summary>
    ''' Runs inside the new domain: it saves the lunch slot and the mask text, then calls fiRegCheck
    ''' so that they are loaded into gintHiruyasumi and gintMASK.
    ''' </summary>
    Private Shared Sub StartWithSavedOptions()
        SaveSetting("jalroMexT", "USER", "HIRUYASUMI", "3")
        SaveSetting("jalroMexT", "OPTION", "OPTMASK", AppDomain.CurrentDomain.GetData("mask"))
        fiRegCheck()
        AppDomain.CurrentDomain.SetData("read", New Integer() {gintHiruyasumi, gintMASK.iNM(1, 2), gintMASK.iNM(3, 4)})
    End Sub

    <Fact>
    Public Sub PresetSectionAndLunchSlotRules()
        ClearSettings()
        SaveSetting("jalroMexT", "OPTION", "SIKO", "3")
        SaveSetting("jalroMexT", "OPTION", "OPTMAX", "2")
        SaveSetting("jalroMexT", "OPTION2", "SIKO", "7")
        SaveSetting("jalroMexT", "USER", "gstrOptReg", "4")
        SaveSetting("jalroMexT", "USER", "gstrPRVOptReg", "2")
        SaveSetting("jalroMexT", "USER", "HIRUYASUMI", "4")
        ' With 4 hours, the saved lunch slot 4 is not below gintHour, so it is reset to 0.
        gintHour = 4
        fiRegCheck()
        ' "4" means the previous preset, which is read and saved back.
        Assert.Equal("2", gstrOptReg)
        Assert.Equal("2", GetSetting("jalroMexT", "USER", "gstrOptReg"))
        ' Preset 2 reads section OPTION2, so its SIKO of 7 replaces the base value of 3.
        Assert.Equal(7, gintSIKO)
        ' A key missing from the preset keeps the base value.
        Assert.Equal(2, gintOPTMAX)
        ' The lunch slot must lie below gintHour.
        Assert.Equal(0, gintHiruyasumi)
    End Sub

    <Fact>
    Public Sub InitTablesResetsRecordsAndNumbersTheSlots()
        ClearSettings()
        gintDay = 5 : gintHour = 6
        ' All 30 slots (5 days × 6 hours) are set to 1 here, and subInitTBL numbers them, giving
        ' gintObiMax 30.
        gintKihon.Initialize()
        For d As Integer = 1 To 5
            For h As Integer = 1 To 6
                gintKihon.NumberMatrix(d, h) = 1
            Next
        Next
        gintClass = 3
        subInitTBL()
        Assert.Equal(0, gintClass)
        Assert.Equal(2, Class_Renamed.Length)
        ' Entry 8 of the day-name table repeats entry 1.
        Assert.Equal(gstrYOUBI(1), gstrYOUBI(8))
        Assert.Equal(30, gintObiMax)
        ' Day 2, hour 1 with 6 hours a day: (2 − 1) × 6 + 1 = 7.
        Assert.Equal(7, gintobiNum(2, 1))
        ' With nothing stored, the seven default school-event options are on and entry 2 is off.
        Assert.Equal(7, gintGakujiOpt(0).iNum)
        Assert.Equal(0, gintGakujiOpt(2).FLG)
        Assert.Equal(1000, ViewXpT3V)
        Assert.Equal("Ｚ", gstrNumABC(26))
    End Sub

    <Fact>
    Public Sub OptionPresetsSaveLoadAndSwitchOff()
        ClearSettings()
        gintDay = 2 : gintHour = 3
        gstrOptReg = "2"
        gintSIKO = 9 : gintOPTMAX = 3 : gintONAJI = 1
        gintMASK = New Define.tbl1416(True)
        gintMASK.iNM(1, 2) = 5
        ' Column 16 lies far past gintHour 3, yet the saved text still carries it back.
        gintMASK.iNM(0, 16) = 7
        ' The values are stored under preset 2 and then cleared, so that subGetOptReg can be seen
        ' to restore them.
        subSetOptReg()
        gintSIKO = 0 : gintOPTMAX = 0 : gintMASK = New Define.tbl1416(True)
        subGetOptReg()
        Assert.Equal(9, gintSIKO)
        Assert.Equal(5, gintMASK.iNM(1, 2))
        Assert.Equal(7, gintMASK.iNM(0, 16))
        ' The loaded set is copied to the base section.
        Assert.Equal("9", GetSetting("jalroMexT", "OPTION", "SIKO"))
        subGetOptOFF()
        ' subGetOptOFF turns gintOPTMAX negative (3 becomes −3) and zeroes gintONAJI and the mask
        ' cells.
        Assert.Equal(-3, gintOPTMAX)
        Assert.Equal(0, gintONAJI)
        Assert.Equal(0, gintMASK.iNM(1, 2))
    End Sub

    <Fact>
    Public Sub MaskTextRoundTrip()
        gintDay = 1 : gintHour = 2
        Dim t As New Define.tbl1416(True)
        t.iNM(0, 0) = 1 : t.iNM(0, 1) = 2 : t.iNM(0, 2) = 3 : t.iNM(1, 0) = 4 : t.iNM(1, 1) = 5 : t.iNM(1, 2) = 6
        Dim s As String = fstriNMComp(t)
        ' With gintDay 1 and gintHour 2, the text covers first indices 0 to 1 and second indices 0
        ' to 2. Each cell takes two digits and each first index its own group, so the cells 4, 5,
        ' 6 become 040506 after the dash.
        Assert.StartsWith("010203-040506-CJ010203", s)
        Assert.Equal(6, fstriNMExpand(s).iNM(1, 2))
        ' Short input leaves the rest zero.
        Assert.Equal(0, fstriNMExpand("01").iNM(1, 1))
    End Sub

    <Fact>
    Public Sub WordPairsSaveAndLoad()
        ClearSettings()
        gintAtoBMAX = 2
        gstrAtoB(1, 1) = "国語" : gstrAtoB(1, 2) = "現代文"
        gstrAtoB(2, 1) = "数学" : gstrAtoB(2, 2) = "数学Ⅰ"
        ' Entry 3 lies past gintAtoBMAX 2, so it does not come back: after sJIDLoad it is Nothing.
        gstrAtoB(3, 1) = "残り"
        sJIDSave()
        gintAtoBMAX = 0
        sJIDLoad()
        Assert.Equal(2, gintAtoBMAX)
        Assert.Equal("数学Ⅰ", gstrAtoB(2, 2))
        Assert.Null(gstrAtoB(3, 1))
    End Sub

    <Fact>
    Public Sub MenusFollowTheMode()
        ClearSettings()
        ' A stored ITTE of 2 shows as the check on menuItteLittle.
        SaveSetting("jalroMexT", "USER", "ITTE", "2")
        Dim f = MdiParentForm.Instance
        ' The undo menu follows ItteCount: it is off at 0 and on at 1.
        ItteModosi.ItteCount = 0
        ' Each mode sets its own menus. In mode 2 save-as is on; in mode 0 save-as and the window
        ' menu are off; in mode 1 the file menu is off and the window menu on; in mode 3 tools are
        ' off and save is on.
        gintModeFLG = 2
        subMenuSET()
        Assert.True(f.menuSaveAs.Enabled)
        Assert.True(f.menuItteLittle.Checked)
        Assert.False(f.menuItteModosi.Enabled)
        ItteModosi.ItteCount = 1
        subMenuSET()
        Assert.True(f.menuItteModosi.Enabled)
        gintModeFLG = 0
        subMenuSET()
        Assert.False(f.menuSaveAs.Enabled)
        Assert.False(f.window.Enabled)
        gintModeFLG = 1
        subMenuSET()
        Assert.False(f.menuFile.Enabled)
        Assert.True(f.window.Enabled)
        gintModeFLG = 3
        subMenuSET()
        Assert.False(f.menuTools.Enabled)
        Assert.True(f.menuSave.Enabled)
    End Sub

    <Fact>
    Public Sub HelpSaysWhenTheGuideIsMissingAndOpensItOtherwise()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        ' An empty temporary folder stands as the application folder, given with a trailing
        ' backslash as at start.
        gstrAplPath = dir & "\"
        GstrNameOfHelpP = ""
        Dim shown = MsgBoxes.Answer(Sub() subHELPOpen(""))
        Assert.Equal({"ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。"}, shown.ToArray)
        ' The guide here is a script, so starting it shows that it was opened.
        Dim opened As String = Path.Combine(dir, "opened")
        ' A shell script is written under the guide's file name, and chmod makes it executable.
        ' Starting the guide therefore runs the script, which writes the marker file.
        File.WriteAllText(Path.Combine(dir, "詳細ガイド.pdf"), "#!/bin/sh" & vbLf & "echo guide > """ & opened & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "詳細ガイド.pdf")).WaitForExit()
        shown = MsgBoxes.Answer(Sub() subHELPOpen(""))
        Assert.Empty(shown)
        ' The started process runs on its own, so the test polls for the marker for up to 50 × 100
        ' ms = 5 seconds.
        For i As Integer = 1 To 50
            If File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(opened))
    End Sub

    <Fact>
    Public Sub GuideMessagesShowInTurnThenStop()
        ' With gintGuideNum 2, both messages show in order. gintGuideFLG is then 0, so a second
        ' call shows nothing.
        gintGuideFLG = 2
        gintGuideNum = 2
        gstrGuideMES(1) = "最初"
        gstrGuideMES(2) = "次"
        Dim shown = MsgBoxes.Answer(Sub() subGuideMES())
        Assert.Equal(2, shown.Count)
        Assert.StartsWith("最初", shown(0))
        Assert.StartsWith("次", shown(1))
        Assert.Equal(0, gintGuideFLG)
        Assert.Empty(MsgBoxes.Answer(Sub() subGuideMES()))
    End Sub

    <Fact>
    Public Sub WaitCursorStaysUntilEveryWaitIsMatched()
        ' Two waits need two matching defaults before the cursor returns to default.
        SetMousePtr(Cursors.WaitCursor)
        SetMousePtr(Cursors.WaitCursor)
        SetMousePtr(Cursors.Default)
        Assert.Equal(Cursors.WaitCursor, Cursor.Current)
        SetMousePtr(Cursors.Default)
        Assert.Equal(Cursors.Default, Cursor.Current)
        ' The count never goes below zero.
        SetMousePtr(Cursors.Default)
        SetMousePtr(Cursors.WaitCursor)
        Assert.Equal(Cursors.WaitCursor, Cursor.Current)
        SetMousePtr(Cursors.Default)
    End Sub
End Class
