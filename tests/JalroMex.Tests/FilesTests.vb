Imports System.IO

' Opening and saving timetable files (.ide/.idex), recent files, file-name codes.
Public Class FilesTests
    ' data/sample.idex, written by funPutIdeFile: days 月・火 of hours １・２; classes 1年1組 and 2年1組,
    ' lessons 国語 and 数学, teachers 佐藤 and 鈴木; session 1 (1年1組 国語 佐藤) 2 periods, one at 月１;
    ' session 2 (2年1組 数学 鈴木) at 火２; elective 選択A at 月２ (1年1組 数学 鈴木, 2年1組 国語 佐藤).
    Private ReadOnly Sample As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data", "sample.idex"))
    ''' <summary>
    ''' Directory.CreateDirectory returns the existing folder when it is already there, so every
    ''' test reuses one temporary folder and overwrites its files by name.
    ''' </summary>
    Private ReadOnly Tmp As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "FilesTests")).FullName
    ''' <summary>
    ''' The main window's caption with no file open; the tests expect the opened file's name to be
    ''' appended to it directly.
    ''' </summary>
    Private Const Title As String = "さくらのＡＩ時間割 2023 Pro 体験版　"

    ''' <summary>
    ''' Resets the shared globals and the main window between tests, because every test drives the
    ''' same program state. The recent-file list is stored under the "jalroMexT" settings key and is
    ''' wiped here.
    ''' </summary>
    Private Sub Fresh()
        subInitTBL()
        gintAIRENDO = 1
        MdiParentForm.Instance.Show()
        MdiParentForm.Instance.Text = Title
        gstrDESTPATH = "" : gstrDataFileName = ""
        Try
            ' DeleteSetting raises an error when the section does not exist yet, so the error is
            ' swallowed.
            DeleteSetting("jalroMexT", "Recent")
        Catch
        End Try
    End Sub

    ' Runs action with no dialogs: every file name asked for is answered with the temporary file.
    Private Sub AnsweredWith(ByVal tempFile As String, ByVal action As Action)
        SaveSetting("jalroMexT", "OPTION", "TEMPPATH", tempFile)
        GBolTextFile = False
        ' The Finally block puts GBolTextFile back to True even when an assertion inside the
        ' action fails, so the next test starts with normal dialogs.
        Try
            action()
        Finally
            GBolTextFile = True
        End Try
    End Sub

    <Fact>
    Public Sub CommandLineOpensAnIdexAndIgnoresAMissingFile()
        Fresh()
        ' The path is quoted the way a command line passes it. A return value of 0 with the path
        ' stored unquoted shows that the quotes are stripped. After a successful open, gintModeFLG
        ' is expected to be 2 and the file is expected in recent slot 1.
        Assert.Equal(0, fintOpenFile("""" & Sample & """"))
        Assert.Equal(Title & "sample.idex", MdiParentForm.Instance.Text)
        Assert.Equal(Sample, gstrDESTPATH)
        Assert.Equal(2, gintModeFLG)
        Assert.Equal(Sample, GetSetting("jalroMexT", "Recent", "1"))
        Fresh()
        ' A missing file still returns 0, but the caption and gstrDESTPATH are left as Fresh set
        ' them.
        Assert.Equal(0, fintOpenFile(Path.Combine(Tmp, "nai.idex")))
        Assert.Equal("", gstrDESTPATH)
        Assert.Equal(Title, MdiParentForm.Instance.Text)
        ' the start-up form opens the file it is given (no dialog: the temporary file's name) the same way
        Dim kidou = frmKidouSP.Instance
        ' The start-up form is expected to close and dispose itself after its Open button loads
        ' the answered file.
        AnsweredWith(Sample, Sub()
                                 kidou.Show(MdiParentForm.Instance)
                                 kidou.cmdOpen.PerformClick()
                             End Sub)
        Assert.True(kidou.IsDisposed)
        Assert.Equal(Title & "sample.idex", MdiParentForm.Instance.Text)
    End Sub

    <Fact>
    Public Sub OpenShowsTheReportAndTheOverallTimetable()
        Fresh()
        Assert.Equal(0, fintOpenFile(Sample))
        Assert.Equal({"2年1組", "佐藤", "選択A"}, {Class_Renamed(2).strName, Teach(1).strName, Sentaku(1).strName})
        ' jFlg is a character array with one mark per period, so this elective row has exactly one
        ' period.
        Assert.Equal("○", New String(Sentaku(1).CRLT(2).jFlg))
        Assert.Equal({1, 1}, {Sessions(1).intDnum(1), Sessions(1).intHnum(1)})
        Dim kids = MdiParentForm.Instance.MdiChildren
        Assert.Contains(frmAutoReport.Instance, kids)
        Assert.Contains(frmTenall2.Instance, kids)
        ' Worked count from the sample: session 1 has 2 periods, session 2 has 1 and the elective
        ' has 1, giving 4. Three of them are placed (月１, 火２, 月２), which leaves 1.
        Assert.Equal("全コマ数　4" & vbCrLf & "配置済み　3" & vbCrLf & "残り　　　1", frmAutoReport.Instance.lblReport.Text)
        ' classes by day and hour: 月１ 月２ 火１ 火２
        Dim g = frmTenall2.Instance.grdTena
        ' Columns run day by day and then hour by hour, so column 1 is the second hour of the
        ' first day.
        Assert.Equal("月２", g.Columns(1).HeaderText)
        ' 1年1組 has 国語 from session 1 at 月１ and 数学 from the elective at 月２.
        Assert.Equal({"国語", "数学", "", ""}, {0, 1, 2, 3}.Select(Function(c) CStr(g.Rows(0).Cells(c).Value)))
        ' 2年1組 has 国語 from the elective at 月２ and 数学 from session 2 at 火２.
        Assert.Equal({"", "国語", "", "数学"}, {0, 1, 2, 3}.Select(Function(c) CStr(g.Rows(1).Cells(c).Value)))
        ' the same routine draws teachers
        frmTeachJA.Instance.frmTeachJA_Paint(frmTeachJA.Instance)
        Assert.Equal("鈴木", frmTeachJA.Instance.grdTena.Rows(1).HeaderCell.Value)
        ' 鈴木 teaches 数学 both in the elective (月２) and in session 2 (火２).
        Assert.Equal({"", "数学", "", "数学"}, {0, 1, 2, 3}.Select(Function(c) CStr(frmTeachJA.Instance.grdTena.Rows(1).Cells(c).Value)))
        ' a file in the simple-setup state shows the grade table
        GintFileState = 0
        ' With GintFileState at 0, SetREPandTena is expected to show the grade table in place of
        ' the report and the overall timetable.
        SetREPandTena()
        Assert.Contains(frmTestV.Instance, MdiParentForm.Instance.MdiChildren)
        Assert.Equal("１年　1年1組" & vbCrLf & "２年　2年1組" & vbCrLf, frmTestV.Instance.lblNen.Text)
    End Sub

    <Fact>
    Public Sub SaveAsWritesWhatWasReadAndTheBackupGoesToSaveAs()
        Fresh()
        Dim outFile = Path.Combine(Tmp, "out.idex")
        ' The target is emptied first, so the equality check below can pass only if save-as
        ' actually wrote the file.
        File.WriteAllText(outFile, "")
        AnsweredWith(outFile, Sub()
            Assert.Equal(0, fintOpenFile(Sample))
            ' gintUpdateFlg 1 marks the data as changed. A successful save is expected to set it
            ' back to 0.
            gintUpdateFlg = 1
            MdiParentForm.Instance.menuSaveAs_Click(MdiParentForm.Instance.menuSaveAs, EventArgs.Empty)
            Assert.Equal(File.ReadAllText(Sample), File.ReadAllText(outFile))
            Assert.Equal(Title & "out.idex", MdiParentForm.Instance.Text)
            Assert.Equal(0, gintUpdateFlg)
            Assert.Equal(outFile, GetSetting("jalroMexT", "Recent", "1"))
            ' an auto-backup file is opened, then sent to save-as under another name
            Dim backup = Path.Combine(Tmp, "自動バックアップ.ide")
            File.Copy(Sample, backup, True)
            ' Emptied again so the second comparison proves that the second save wrote the file.
            File.WriteAllText(outFile, "")
            ' Opening the backup shows exactly one message and then runs save-as. Because the
            ' dialog is answered with outFile, gstrDESTPATH ends as outFile and not as the backup
            ' path.
            Dim shown = MsgBoxes.Answer(Sub() fintOpenFile(backup))
            Assert.Equal({"自動バックアップファイルを開きました。名前を変えて保存して下さい"}, shown)
            Assert.Equal(outFile, gstrDESTPATH)
            Assert.Equal(File.ReadAllText(Sample), File.ReadAllText(outFile))
        End Sub)
    End Sub

    <Fact>
    Public Sub RecentListAddsReordersRemovesAndRebuilds()
        Fresh()
        Dim items = MdiParentForm.Instance.menuFile.DropDownItems
        ' A is added twice. The duplicate is expected to move to the front instead of making a
        ' fourth entry, so the list reads A, C, B. RegSort(0) rebuilds the menu.
        subPutRecentFiles("A.idex") : subPutRecentFiles("B.idex") : subPutRecentFiles("C.idex") : subPutRecentFiles("A.idex")
        RegSort(0)
        Assert.Equal({"A.idex", "C.idex", "B.idex", "終了(&X)"}, {11, 12, 13, 14}.Select(Function(i) items(i).Text))
        ' Recent entries start at menu index 11. Eleven fixed items, three entries and the exit
        ' item give 15.
        Assert.Equal(15, items.Count)
        ' The selected item is the one the Delete key handler acts on, here C.
        items(12).Select()
        ' Answering Yes confirms the removal. The stored count drops from 3 to 2 and B moves up to
        ' index 12.
        Dim shown = MsgBoxes.Answer(Sub() MdiParentForm.Instance.MRecent_Keydown(Nothing, New KeyEventArgs(Keys.Delete)), DialogResult.Yes)
        Assert.Equal({"C.idexを最近扱ったファイルリストから削除しますか"}, shown)
        Assert.Equal("2", GetSetting("jalroMexT", "Recent", "Num"))
        Assert.Equal({"A.idex", "B.idex", "終了(&X)"}, {11, 12, 13}.Select(Function(i) items(i).Text))
        ' removing slot 1 by number moves the rest up and rebuilds the menu
        RegSort(1)
        Assert.Equal({"B.idex", "終了(&X)"}, {11, 12}.Select(Function(i) items(i).Text))
        ' clicking an entry opens that file
        subPutRecentFiles(Sample)
        RegSort(0)
        items(11).PerformClick()
        Assert.Equal(Title & "sample.idex", MdiParentForm.Instance.Text)
    End Sub

    <Fact>
    Public Sub ASecondFileFromTheRecentListShowsOnlyItsOwnWindows()
        Fresh()
        ' the same timetable in the simple-setup state, with grade 3 in place of grade 1
        Dim kantan = Path.Combine(Tmp, "kantan.idex")
        ' The edits are plain text replacements on the saved file, so they depend on the exact
        ' quoting of the header field and of the grade name.
        File.WriteAllText(kantan, File.ReadAllText(Sample).Replace("""IDEX"",1,", """IDEX"",0,").Replace("1年1組", "3年1組").Replace("""１年""", """３年"""))
        Assert.Equal(0, fintOpenFile(kantan))
        Dim items = MdiParentForm.Instance.menuFile.DropDownItems
        ' The names are sorted so the comparison does not depend on window order, and the lambda
        ' re-reads the window list each time it is called.
        Dim kids = Function() MdiParentForm.Instance.MdiChildren.Select(Function(f) f.Name).OrderBy(Function(n) n)
        subPutRecentFiles(Sample) : RegSort(0)
        items(11).PerformClick()
        Assert.Equal({"frmAutoReport", "frmTenall2"}, kids())
        subPutRecentFiles(kantan) : RegSort(0)
        items(11).PerformClick()
        ' Opening the simple-setup file after the full one must close the report and the overall
        ' timetable that the first file left open.
        Assert.Equal({"frmTestV"}, kids())
        ' The grade-3 line comes first because the grades keep their order in the file, not their
        ' numbers.
        Assert.Equal("３年　3年1組" & vbCrLf & "２年　2年1組" & vbCrLf, frmTestV.Instance.lblNen.Text)
    End Sub

    <Fact>
    Public Sub FileMenuOpensSavesAndEnds()
        Fresh()
        Dim f = MdiParentForm.Instance
        Dim mine = Path.Combine(Tmp, "mine.idex")
        ' A copy is used so the save below never overwrites the shared sample.
        File.Copy(Sample, mine, True)
        AnsweredWith(mine, Sub()
            f.menuOpen.PerformClick()
            Assert.Equal(Title & "mine.idex", f.Text)
            ' Renaming a class makes the saved text differ from the sample, so finding the new
            ' name proves the current data was written.
            Class_Renamed(1).strName = "特進1組"
            gintUpdateFlg = 1
            f.menuSave.PerformClick()
            Assert.Contains("特進1組", File.ReadAllText(mine))
            Assert.Equal(0, gintUpdateFlg)
        End Sub)
        ' Ending runs outside AnsweredWith, after the save has cleared gintUpdateFlg, and is
        ' expected to dispose the main window.
        f.menuEnd.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub PathCodesWithoutDialogAndSplitting()
        Dim tmpFile = Path.Combine(Tmp, "t.idex")
        File.WriteAllText(tmpFile, "")
        ' With dialogs turned off, code -2 returns the answered temporary name unchanged.
        AnsweredWith(tmpFile, Sub() Assert.Equal(tmpFile, fstrGetPathName(-2, "x.ide")))
        MdiParentForm.Instance.CmnDialogOpen.FileName = "/d/e/f.ide"
        ' Code 5 returns an empty string, but it still splits the open dialog's current FileName
        ' into gstrGetPath (with its trailing slash) and gstrGetFile.
        Assert.Equal("", fstrGetPathName(5, "q.ide"))
        Assert.Equal({"/d/e/", "f.ide"}, {gstrGetPath, gstrGetFile})
        ' a cancelled merge, join or split-output dialog gives no name
        MdiParentForm.Instance.CmnDialogSave.FileName = "old.idex"
        For Each code In {13, 14, -12}
            Dim got As String = Nothing
            MsgBoxes.AnswerFileDialog("", Sub() got = fstrGetPathName(code, "x.ide"))
            Assert.Equal("", got)
        Next
        Dim p As String = "", f As String = ""
        ' SeparatePathAndFile keeps the trailing backslash. A bare file name gets the current
        ' directory plus a backslash.
        SeparatePathAndFile("C:\a\b.idex", p, f)
        Assert.Equal({"C:\a\", "b.idex"}, {p, f})
        SeparatePathAndFile("b.idex", p, f)
        Assert.Equal({CurDir() & "\", "b.idex"}, {p, f})
        ' SeparatePathAndFileName gives the folder without a trailing separator, which matches Tmp
        ' as returned by FullName.
        SeparatePathAndFileName(tmpFile, p, f)
        Assert.Equal({Tmp, "t.idex"}, {p, f})
        ' Surrounding spaces and then the outer quotes are removed, and the inner space is kept.
        Assert.Equal("a b", strUnQuoteString(" ""a b"" "))
        ' An empty name is expected to give False rather than raise an error.
        Assert.Equal({True, False, False}, {FileExists(tmpFile), FileExists(Path.Combine(Tmp, "nai")), FileExists("")})
    End Sub

    <Fact>
    Public Sub TruncatedOrForeignFilesAreRefused()
        Fresh()
        Dim cut = Path.Combine(Tmp, "cut.idex"), foreign = Path.Combine(Tmp, "foreign.ide")
        ' Only the first 20 lines are kept, which cuts the sample off partway.
        File.WriteAllLines(cut, File.ReadAllLines(Sample).Take(20))
        File.WriteAllText(foreign, "hello,world" & vbCrLf)
        Assert.NotEqual(0, funGetIdeFile(cut))
        Assert.NotEqual(0, funGetIdeFile(foreign))
        ' the open path shows the error in the title and leaves no file open
        Assert.Equal(1, fintOpenFile(cut))
        Assert.Equal(Title & "cut.idex（エラー）", MdiParentForm.Instance.Text)
        Assert.Equal({"", "0"}, {gstrDESTPATH, CStr(gintModeFLG)})
    End Sub
End Class
