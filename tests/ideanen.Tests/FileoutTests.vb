' What the companion program does (module fileout): start, file dialogs, reading a data file,
' settings, help and text helpers. The tests share its globals and the registry under the
' throwaway HOME; MsgBoxes (shared with JalroMex.Tests) runs them one at a time.
Public Class FileoutTests
    ''' <summary>
    ''' The data folder sits three levels above the test output folder, next to the project.
    ''' </summary>
    Private Shared ReadOnly Data As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data"))

    <Fact>
    Public Sub StartLoadsTheSettingsAndTheFileMenuOpensADataFile()
        ' The settings are written before Show because the checks right after Show expect the form
        ' to have loaded them. The user ID is read from a different application key.
        SaveSetting("ideanen", "User", "Tena", "5")
        SaveSetting("ideaai2020", "User", "ID", "U123")
        Dim f As fmdiSt = Global.ideanen.My.MyProject.Forms.fmdiSt 'the main form, as the start makes it
        f.Show()
        Assert.Equal(5, gintTENA)
        Assert.Equal("U123", gstrUserID)
        Assert.Equal(3, gintLetters) 'not saved: the default
        ' The title is expected to read "ideanen - " plus the file's name, and one class to be
        ' loaded.
        AnswerFileDialog(Path.Combine(Data, "small.idd"), Sub() f.mnuOpen.PerformClick())
        Assert.Equal("ideanen - small.idd", f.Text)
        Assert.Equal(1, gintCMAX)
        f.Close()
    End Sub

    <Fact>
    Public Sub ABrokenFileAfterAGoodOneLeavesThePlainTitle()
        Dim f As fmdiSt = Global.ideanen.My.MyProject.Forms.fmdiSt
        f.Show()
        Try
            AnswerFileDialog(Path.Combine(Data, "small.idd"), Sub() f.mnuOpen.PerformClick())
            ' The outer Answer dismisses the read-error message. The title is expected to fall
            ' back to the plain name and not keep the earlier file's name.
            MsgBoxes.Answer(Sub() AnswerFileDialog(Path.Combine(Data, "bad.idd"), Sub() f.mnuOpen.PerformClick()))
            Assert.Equal("ideanen", f.Text)
        Finally
            ' The default instance is closed even on failure, so later tests do not find it still
            ' open.
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PrintFileNameIsEmptyWhenTheDialogIsCancelled()
        Dim target As String = Path.Combine(Path.GetTempPath(), "out.txt")
        Dim chosen As String = Nothing
        AnswerFileDialog(target, Sub() chosen = fstrGetPathName(gconstFilePrint))
        Assert.Equal(target, chosen)
        AnswerFileDialog("", Sub() chosen = fstrGetPathName(gconstFilePrint))
        Assert.Equal("", chosen)
    End Sub

    <Fact>
    Public Sub V3FolderIsCutBackToTheLastSlash()
        Dim v3 As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "v3")).FullName
        ' The open dialog needs an existing file to accept. The result is cut back to its folder,
        ' ending at the last slash.
        File.WriteAllText(Path.Combine(v3, "CLASS001"), "")
        Dim chosen As String = Nothing
        AnswerFileDialog(Path.Combine(v3, "CLASS001"), Sub() chosen = fstrGetPathName(gconstFileoutTypeV3))
        Assert.Equal(v3 & "/", chosen)
        AnswerFileDialog("", Sub() chosen = fstrGetPathName(gconstFileoutTypeV3))
        Assert.Equal("", chosen)
    End Sub

    <Fact>
    Public Sub IddFileIsReadWithItsRules()
        gstrDESTPATH = Path.Combine(Data, "small.idd")
        ' subGetNewFile reads the file named by gstrDESTPATH and takes no argument.
        subGetNewFile()
        Assert.Equal(0, IDEFLG)
        Assert.Equal({1S, 1S, 1S, 2S, 3S}, {gintCMAX, gintLMAX, gintTMAX, gintDMAX, gintHMAX})
        ' A blank or all-space mask becomes the default one: 3 periods on each of the 2 days.
        Dim mask As String = "11100000" & "11100000" & StrDup(80, "0")
        Assert.Equal(mask, New String(ClassCLTR(0).strOPT))
        Assert.Equal(mask, New String(ClassCLTR(1).strOPT))
        ' Numbers above the highest class/lesson/teacher number read are cleared.
        Assert.Equal(2, LessonCLTR(0).intEXR)
        Assert.Equal(0, LessonCLTR(1).intEXR)
        Assert.Equal({0S, 1S, 9S, 0S}, Sentakuidd(1).intHnum.Take(4).ToArray)
        Assert.Equal({1S, 0S}, {Sentakuidd(1).intCnum(1), Sentakuidd(1).intCnum(2)})
        ' A period record without a teacher is dropped.
        Assert.Equal(2, gintKMAX)
        ' Two records are kept, and the second one carries number 3.
        Assert.Equal(3, KOMA(2).intNum)
        ' The slot map: slot 9 (day 2, period 1) is the 4th usable slot.
        Assert.Equal(6, obiMAX)
        Assert.Equal(4, gintobiNum(9))
        Assert.Equal(9, gintNumobi(4))
        Assert.Equal(0, gintobiNum(4))
    End Sub

    <Fact>
    Public Sub BadIddFileSaysSoAndClearsThePath()
        gstrDESTPATH = Path.Combine(Data, "bad.idd")
        ' Exactly one message is expected, and it is the read error.
        Dim shown = MsgBoxes.Answer(Sub() subGetNewFile())
        Assert.Single(shown)
        Assert.StartsWith("データファイルが読み込めません", shown(0))
        Assert.Equal("", gstrDESTPATH)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBack()
        gstrRFontName = "ＭＳ 明朝" : gintRFontSize = 12 : gstrRFontBold = "True" : gintRPriterTateyo = 7
        gflgKyositu = 1 : gintOption4 = 3
        ' Writing the values, clearing them and reading them back proves that both the save and
        ' the read go through the registry. The bold flag is kept as the string "True".
        subSetPrinterReg()
        gstrRFontName = "" : gintRFontSize = 0 : gstrRFontBold = "" : gintRPriterTateyo = 0
        gflgKyositu = 0 : gintOption4 = 0
        subGetReg()
        Assert.Equal("ＭＳ 明朝", gstrRFontName)
        Assert.Equal({12S, 7S, 1S, 3S}, {gintRFontSize, gintRPriterTateyo, gflgKyositu, gintOption4})
        Assert.Equal("True", gstrRFontBold)
    End Sub

    <Fact>
    Public Sub HelpSaysWhenTheGuideIsMissingAndOpensItOtherwise()
        ' A fresh random folder guarantees that the guide file is absent on the first call.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        gstrAplPath = dir
        GstrNameOfHelpP = ""
        Assert.Equal({"ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。"}, MsgBoxes.Answer(Sub() subHELPOpen(Nothing, 0)).ToArray)
        ' The guide here is a script, so starting it shows that it was opened.
        Dim opened As String = Path.Combine(dir, "opened")
        File.WriteAllText(Path.Combine(dir, "詳細ガイド.pdf"), "#!/bin/sh" & vbLf & "echo guide > """ & opened & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "詳細ガイド.pdf")).WaitForExit()
        Assert.Empty(MsgBoxes.Answer(Sub() subHELPOpen(Nothing, 0)))
        ' The started process runs on its own, so the test waits up to 50 × 100 ms for the marker
        ' file.
        For i As Integer = 1 To 50
            If File.Exists(opened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(opened))
    End Sub

    <Fact>
    Public Sub MaskAndTextHelpersFollowTheirRules()
        gintDMAX = 5 : gintHMAX = 6
        ' Worked example: the "0" and "1" are kept, and "x" becomes 1 because its period 2 is
        ' within gintHMAX 6. Periods 4 to 6 are open and periods 7 to 8 are closed.
        Dim m As String = fstrAstrMake("0x1")
        Assert.Equal(96, m.Length)
        Assert.Equal("01111100", Left(m, 8))           '"1"/"0" kept, others by day and period count
        Assert.Equal(StrDup(8, "0"), Mid(m, 41, 8))     'day 6 > gintDMAX
        ' Matches are replaced left to right without overlapping, so "aaa" gives "b" plus the
        ' leftover "a". An empty search string leaves the input unchanged.
        Assert.Equal("ba", gfstrChangeChr("aaa", "aa", "b"))
        Assert.Equal("aXaX", gfstrChangeChr("abcabc", "bc", "X"))
        Assert.Equal("abc", gfstrChangeChr("abc", "", "X"))
        ' Slots 1, 9, 17 and 25 are the first period of days 1 to 4. Day 3 repeats code 0, so it
        ' is expected to show as the second Monday. Code 9 is expected to give three spaces.
        gintYOBI(1) = 0 : gintYOBI(2) = 1 : gintYOBI(3) = 0 : gintYOBI(4) = 9
        Assert.Equal("月曜日", FunstrYobi(1))
        Assert.Equal("火曜日", FunstrYobi(9))
        Assert.Equal("月曜(2)", FunstrYobi(17))
        Assert.Equal("   ", FunstrYobi(25))
        ' Slot 16 is period 8 of day 2 and slot 9 is period 1. A negative slot is expected to show
        ' a dash for the number.
        Assert.Equal("８時限", FunstrJigen(16))
        Assert.Equal("１時限", FunstrJigen(9))
        Assert.Equal("－時限", FunstrJigen(-1))
    End Sub
End Class
