Imports System.IO

' Importing an old .idd timetable file, and the mask rules it rests on.
Public Class IddTests
    ' data/old.idd: 5 days (the fifth a Sunday) of 6 hours; classes 1-1 and 1-2, lessons Kokugo and
    ' Rika (room of class 2), teachers Yamada and Sato; elective SenA (2 blocks of 2, the first
    ' at day 3 hours 1-2) for both classes; periods: session 1 at slot 3 and a 2-hour block not
    ' placed, session 2 at slot 12, and one record without a class (dropped).
    Private ReadOnly OldIdd As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "data", "old.idd"))

    <Fact>
    Public Sub SaveAsAfterAnImportProposesTheShownIdeName()
        Dim abc = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "IddTests")).FullName, "abc.idd")
        File.Copy(OldIdd, abc, True)
        subInitTBL()
        MsgBoxes.Answer(Sub() fintOpenFile(abc))
        Dim shown = MsgBoxes.AnswerFileDialog("", Sub() MdiParentForm.Instance.menuSaveAs.PerformClick())
        Assert.Equal("出力先のファイル名を指定", shown(0))
        Assert.Equal(Path.ChangeExtension(abc, ".ide"), MdiParentForm.Instance.CmnDialogSave.FileName)
    End Sub

    <Fact>
    Public Sub OldFileOpensThroughMainsPath()
        gintDay = 5 : gintHour = 6
        subInitTBL()
        gintUpdateFlg = 0
        Dim shown = MsgBoxes.Answer(Sub() Assert.Equal(0, fintOpenFile(OldIdd)))
        Assert.Contains("新しいファイル形式", Assert.Single(shown))
        Assert.Equal("old.ide", gstrDataFileName)
        Assert.Equal(OldIdd, gstrDESTPATH)
        Assert.Equal(1, gintUpdateFlg)
        ' Header and base grid: the blank row-0 mask gives days x hours.
        Assert.Equal(5, gintDay) : Assert.Equal(6, gintHour)
        Assert.Equal("日曜日", gstrDay(5))
        Assert.Equal("６時限", gstrHour(6))
        Assert.Equal(1, gintKihon.NumberMatrix(5, 6))
        Assert.Equal(0, gintKihon.NumberMatrix(5, 7))
        ' Classes, one room per class, and their option grids.
        Assert.Equal(2, gintClass) : Assert.Equal(2, gintRoom)
        Assert.Equal("1-2", Class_Renamed(2).strName)
        Assert.Equal("1-2", Room(2).strName)
        Assert.Equal(2, Class_Renamed(2).intRoom)
        Dim c1 = Class_Renamed(1).iOPT.NumberMatrix
        Assert.Equal({1, 0, 1, 90, 1, 0}, {c1(1, 6), c1(2, 1), c1(2, 2), c1(4, 1), c1(5, 1), c1(6, 1)})
        Assert.Equal(1, Class_Renamed(2).iOPT.NumberMatrix(5, 6))
        ' Lessons (the extra number is the class whose room the lesson uses) and teachers.
        Assert.Equal(2, gintLesson)
        Assert.Equal("Rika", Lesson(2).strName)
        Assert.Equal(2, Lesson(2).intRoom)
        Assert.Equal(2, gintTeach)
        Assert.Equal(0, Teach(1).iOPT.NumberMatrix(4, 1))
        ' Sessions: records grouped by number, class, lesson and teacher; blocks share intJnum.
        Assert.Equal(2, LastSessionIndex)
        With Sessions(1)
            Assert.Equal({1, 1, 1, 1}, {.CRLT(0).intC, .CRLT(0).intR, .CRLT(0).intL, .CRLT(0).intT})
            Assert.Equal(3, .numMAX)
            Assert.Equal({1, 3, 10}, {.intDnum(1), .intHnum(1), .intNKJH(1).intHOPT})
            Assert.Equal({0, 2, 2, 11, 13}, {.intDnum(2), .intNKJH(2).intJnum, .intNKJH(3).intJnum, .intNKJH(2).intHOPT, .intNKJH(3).intHOPT})
        End With
        Assert.Equal({2, 2, 4}, {Sessions(2).CRLT(0).intT, Sessions(2).intDnum(1), Sessions(2).intHnum(1)})
        ' Electives: one row per class, every row in every period.
        Assert.Equal(1, ChoiceCount)
        With Sentaku(1)
            Assert.Equal(2, .intCRLTMAX)
            Assert.Equal({2, 2, 2, 2}, {.CRLT(2).intC, .CRLT(2).intR, .CRLT(2).intL, .CRLT(2).intT})
            Assert.Equal("○○○○", New String(.CRLT(1).jFlg))
            Assert.Equal(4, .numMAX)
            Assert.Equal({3, 1, 3, 2, 0}, {.intDnum(1), .intHnum(1), .intDnum(2), .intHnum(2), .intDnum(3)})
        End With
        ' The grids are rebuilt: placed periods are in the cells, the rest are left over.
        Assert.Equal(1, InClass2020(1).DDHH(1)(3).IntNKJH_AR(1).intNum)
        Assert.Equal(33, InTeach2020(2).DDHH(3)(2).IntNKJH_AR(1).intHOPT)
        Assert.Equal({5, 2}, {gintKOMA, gintNOKORI})
    End Sub

    <Fact>
    Public Sub SectionLettersChooseTheTables()
        gintDay = 5 : gintHour = 6
        subInitTBL()
        Assert.Equal(0, subGetiddFILE(OldIdd, "LT"))
        Assert.Equal({0, 2, 2, 0, 0}, {gintClass, gintLesson, gintTeach, LastSessionIndex, ChoiceCount})
        Assert.Equal("Sato", Teach(2).strName)
    End Sub

    <Fact>
    Public Sub BrokenFileShowsTheReadErrorAndReturnsNonzero()
        Dim p As String = Path.GetTempFileName()
        File.WriteAllText(p, "0,0,6,0,3,0,""x"",2,2,2,2,1,0,0" & vbCrLf)
        gstrDESTPATH = p
        Dim r As Integer = 0
        Dim shown = MsgBoxes.Answer(Sub() r = subGetiddFILE(p, "HCLTSJ"))
        Assert.NotEqual(0, r)
        Assert.Equal("データファイルが読み込めません．時間割データ以外のファイルを指定したか、ファイルの内容が壊れています", Assert.Single(shown))
        Assert.Equal("", gstrDESTPATH)
        File.Delete(p)
    End Sub

    <Fact>
    Public Sub MaskCharactersSetTheGrid()
        gintDay = 5 : gintHour = 6
        Dim t As New tbl1416(True)
        t.iNM(1, 1) = 5 : t.iNM(1, 8) = 7 : t.iNM(2, 3) = 5
        ' "0" and " " close a cell, digits open it, K is 90, F and S open it unless flagged,
        ' any other character keeps the cell, and past the end the cell is closed.
        subiddOptSet(t, "0 19KFSXFS", 0)
        Assert.Equal({0, 0, 1, 1, 90, 1, 1, 7, 1, 1, 0}, {t.iNM(1, 1), t.iNM(1, 2), t.iNM(1, 3), t.iNM(1, 4), t.iNM(1, 5), t.iNM(1, 6), t.iNM(1, 7), t.iNM(1, 8), t.iNM(2, 1), t.iNM(2, 2), t.iNM(2, 3)})
        subiddOptSet(t, "     FS", 1)
        Assert.Equal({50, 52}, {t.iNM(1, 6), t.iNM(1, 7)})
        ' The elective form writes only at "S" and keeps every other cell.
        Dim g(14, 16) As Integer
        g(1, 2) = 3 : g(2, 1) = 3
        subiddOptSetS(g, "S0 0000010", 1)
        subiddOptSetS(g, "00000000S", 0)
        Assert.Equal({52, 3, 0, 1}, {g(1, 1), g(1, 2), g(1, 3), g(2, 1)})
    End Sub
End Class
