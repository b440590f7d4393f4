' Reading .ide/.idex: tests/JalroMex.Tests/data/sample.idex was written by the timetable program's
' save routine (JalroMex funPutIdeFile): days 月・火 of 2
' hours, 2 classes, 2 lessons, 2 teachers (the second not on 火１), session 1 with one period at
' 月１ and one not placed, session 2 at 火２, elective 選択A at 月２ for both classes.
Public Class FunGetIdeFileJTests
    <Fact>
    Public Sub IdexWrittenByTheTimetableProgramIsRead()
        gstrDESTPATH = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "JalroMex.Tests", "data", "sample.idex"))
        subGetNewFile()
        Assert.Equal(1, IDEFLG)
        Assert.Equal({2S, 2S, 2S, 2S, 2S, 1S}, {gintDMAX, gintHMAX, gintCMAX, gintLMAX, gintTMAX, gintSMAX})
        Assert.Equal("1100000011000000" & StrDup(80, "0"), New String(ClassCLTR(0).strOPT))
        Assert.Equal("1100000001000000", Left(New String(TeachCLTR(2).strOPT), 16))
        Assert.Equal(4, obiMAX)
        Assert.Equal({"2年1組", "数学", "鈴木"}, {ClassCLTR(2).strName, LessonCLTR(2).strName, TeachCLTR(2).strName})
        Assert.Equal({0S, 1S}, {gintYOBI(1), gintYOBI(2)})
        ' one period record per block: slot (day-1)*8+hour, 0 when not placed
        Assert.Equal(3, gintKMAX)
        Assert.Equal({1S, 0S, 10S}, {KOMA(1).intHnum, KOMA(2).intHnum, KOMA(3).intHnum})
        Assert.Equal({2S, 2S, 2S}, {KOMA(3).intCnum, KOMA(3).intLnum, KOMA(3).intTnum})
        With Sentakuidd(1)
            Assert.Equal("選択A", .strName)
            Assert.Equal({2S, 1S, 2S}, {.intCLTMAX, .intTimes, .intHnum(1)})
            Assert.Equal("0S0", Left(New String(.strOPT), 3))
            Assert.Equal({2S, 1S, 1S}, {.intCnum(2), .intLnum(2), .intTnum(2)})
        End With
    End Sub
End Class
