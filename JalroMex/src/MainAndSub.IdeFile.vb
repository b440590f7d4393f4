Option Strict Off
Option Explicit On

Partial Module MainAndSub
    '時間割データ（.ide/.idex）の形式
    '  見出し  "IDEX", GintFileState, 日数, 時限数, クラス数, 教室数, 科目数, 先生数, 授業数, 選択授業数
    '          基本の配置可能表（fstriNMComp の文字列）、曜日名（１行に１つ）、時限名（１行に１つ）
    '  CDATA: RDATA: LDATA: TDATA:  クラス・教室・科目・先生（0番から）
    '  JDATA: SDATA:  授業・選択授業（0番から。組の行、コマの行が続く）

    '時間割データの読み込み　0:読み込んだ 0以外:読めない
    Public Function funGetIdeFile(ByVal strPath As String) As Integer
        Dim k As Integer, i As Integer
        Dim strIN As String = ""
        k = FreeFile()
        ' Finally closes the file on every exit, including the early Return 1 and Return 2.
        Try
            FileOpen(k, strPath, OpenMode.Input)
            Input(k, strIN)
            ' A file that does not start with the IDEX mark is rejected before any global is
            ' changed.
            If strIN <> "IDEX" Then Return 1
            ' The counts go straight into the globals and decide how many names and records the
            ' following reads take.
            Input(k, GintFileState)
            Input(k, gintDay)
            Input(k, gintHour)
            Input(k, gintClass)
            Input(k, gintRoom)
            Input(k, gintLesson)
            Input(k, gintTeach)
            Input(k, LastSessionIndex)
            Input(k, ChoiceCount)
            ' This is called after the counts are read and before the day and hour names are read
            ' into gstrDay and gstrHour.
            Call InitDayAndHour()
            Input(k, strIN)
            ' fstriNMExpand reverses the fstriNMComp string that funPutIdeFile writes.
            gintKihon.NumberMatrix = fstriNMExpand(strIN).iNM
            For i = 1 To gintDay
                Input(k, gstrDay(i))
            Next i
            For i = 1 To gintHour
                Input(k, gstrHour(i))
            Next i
            ' Sections must appear in the order funPutIdeFile writes them. OrElse stops at the
            ' first wrong marker and returns 2, and the tables read before it stay replaced.
            If subGetCLTR(k, "CDATA:", Class_Renamed, gintClass) OrElse subGetCLTR(k, "RDATA:", Room, gintRoom) OrElse
               subGetCLTR(k, "LDATA:", Lesson, gintLesson) OrElse subGetCLTR(k, "TDATA:", Teach, gintTeach) OrElse
               subGetJYUGYO(k, "JDATA:", Sessions, LastSessionIndex) OrElse subGetJYUGYO(k, "SDATA:", Sentaku, ChoiceCount) Then Return 2
        Catch ex As Exception
            ' Any read or conversion failure, such as a short file, gives 3 with no message.
            Return 3
        Finally
            FileClose(k)
        End Try
        ' This is reached only after a successful read.
        Call sJSSETALL(True)
        Return 0
    End Function

    '時間割データの書き込み　0:書いた 0以外:書けない
    Public Function funPutIdeFile(ByVal strPath As String) As Integer
        Dim k As Integer, i As Integer
        k = FreeFile()
        Try
            FileOpen(k, strPath, OpenMode.Output)
            ' WriteLine writes comma-separated fields that Input reads back one by one. Each write
            ' here must match its read in funGetIdeFile field for field.
            WriteLine(k, "IDEX", GintFileState, gintDay, gintHour, gintClass, gintRoom, gintLesson, gintTeach, LastSessionIndex, ChoiceCount)
            WriteLine(k, fstriNMComp(gintKihon.NumberMatrix))
            For i = 1 To gintDay
                ' & "" turns a Nothing name into an empty string, so a field is always written.
                WriteLine(k, gstrDay(i) & "")
            Next i
            For i = 1 To gintHour
                WriteLine(k, gstrHour(i) & "")
            Next i
            ' Sections are written in the fixed order that funGetIdeFile checks.
            subPutCLTR(k, "CDATA:", Class_Renamed, gintClass)
            subPutCLTR(k, "RDATA:", Room, gintRoom)
            subPutCLTR(k, "LDATA:", Lesson, gintLesson)
            subPutCLTR(k, "TDATA:", Teach, gintTeach)
            subPutJYUGYO(k, "JDATA:", Sessions, LastSessionIndex)
            subPutJYUGYO(k, "SDATA:", Sentaku, ChoiceCount)
        Catch ex As Exception
            ' Unlike the reader, this reports a failure to the user before returning 1.
            MsgBox("時間割データファイルを保存できませんでした。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "保存エラー")
            Return 1
        Finally
            FileClose(k)
        End Try
        Return 0
    End Function

    'クラス・教室・科目・先生（同じ型）の書き込み
    Private Sub subPutCLTR(ByVal k As Integer, ByVal strMark As String, ByRef tb() As tblClass, ByVal n As Integer)
        WriteLine(k, strMark)
        ' Record 0 is written too, so n+1 records follow each marker.
        For i As Integer = 0 To n
            With tb(i)
                WriteLine(k, .strName & "", .strName1 & "", .strName2 & "", .intNum, .intRoom, .intLEN, .lngColor, .strZoku1 & "", .strZoku2 & "",
                          .strZoku3 & "", .strZoku4 & "", .strZoku5 & "", .strZoku6 & "", .strsCHOOL & "", fstriNMComp(.iOPT.NumberMatrix), .intSpecialP, .int2PerDay,
                          .optRENZOK, .opt1JKN, .optMAX, .optRENs, .optRENBRK, .optNJKN, .opt1JKin, .optGOZEN, .optONAJ,
                          .optTCLSRen, .optSameGakunen, .optSameSchool)
            End With
        Next i
    End Sub

    'クラス・教室・科目・先生の読み込み　見出しが違えば True
    Private Function subGetCLTR(ByVal k As Integer, ByVal strMark As String, ByRef tb() As tblClass, ByVal n As Integer) As Boolean
        Dim strIN As String = ""
        Input(k, strIN)
        ' A wrong marker returns before ReDim, so the table is left as it was.
        If strIN <> strMark Then Return True
        ' The table is sized to exactly 0 to n and initialized first, so fields not stored in the
        ' file keep their InitTbClass values.
        ReDim tb(n)
        InitTbClass(tb)
        For i As Integer = 0 To n
            With tb(i)
                Input(k, .strName) : Input(k, .strName1) : Input(k, .strName2) : Input(k, .intNum) : Input(k, .intRoom)
                Input(k, .intLEN) : Input(k, .lngColor) : Input(k, .strZoku1) : Input(k, .strZoku2) : Input(k, .strZoku3)
                Input(k, .strZoku4) : Input(k, .strZoku5) : Input(k, .strZoku6) : Input(k, .strsCHOOL)
                Input(k, strIN)
                .iOPT.NumberMatrix = fstriNMExpand(strIN).iNM
                Input(k, .intSpecialP) : Input(k, .int2PerDay) : Input(k, .optRENZOK) : Input(k, .opt1JKN) : Input(k, .optMAX)
                Input(k, .optRENs) : Input(k, .optRENBRK) : Input(k, .optNJKN) : Input(k, .opt1JKin) : Input(k, .optGOZEN)
                Input(k, .optONAJ) : Input(k, .optTCLSRen) : Input(k, .optSameGakunen) : Input(k, .optSameSchool)
            End With
        Next i
        Return False
    End Function

    '授業・選択授業（同じ型）の書き込み。配置した曜日・時限もコマの行に入る
    Private Sub subPutJYUGYO(ByVal k As Integer, ByVal strMark As String, ByRef tb() As TblAllJYUGYO, ByVal n As Integer)
        Dim strDays As String, j As Integer
        WriteLine(k, strMark)
        For i As Integer = 0 To n
            With tb(i)
                .Initialize()
                strDays = ""
                ' The available days are joined with spaces, so {1, 3, 5} becomes "1 3 5". A
                ' Nothing array is written as an empty string.
                If .AvailableDays IsNot Nothing Then strDays = Join(Array.ConvertAll(.AvailableDays, Function(v) CStr(v)))
                WriteLine(k, .strName & "", .strName1 & "", .strName2 & "", .intNum, .numMAX, .intCRLTMAX, .intSpecialP, strDays)
                ' Group rows run from 0 to intCRLTMAX and piece rows from 1 to numMAX. The reader
                ' uses the same ranges.
                For j = 0 To .intCRLTMAX
                    ' CStr turns the jFlg character array into one string.
                    WriteLine(k, .CRLT(j).intC, .CRLT(j).intR, .CRLT(j).intL, .CRLT(j).intT, .CRLT(j).intSQ, CStr(.CRLT(j).jFlg) & "")
                Next j
                For j = 1 To .numMAX
                    WriteLine(k, .intNKJH(j).intNum, .intNKJH(j).intKnum, .intNKJH(j).intJnum, .intNKJH(j).intHOPT, .intDnum(j), .intHnum(j))
                Next j
            End With
        Next i
    End Sub

    '授業・選択授業の読み込み　見出しが違えば True
    Private Function subGetJYUGYO(ByVal k As Integer, ByVal strMark As String, ByRef tb() As TblAllJYUGYO, ByVal n As Integer) As Boolean
        Dim strIN As String = "", j As Integer
        Input(k, strIN)
        If strIN <> strMark Then Return True
        ' Unlike subGetCLTR, no table-wide initializer runs here. Each record's arrays are sized
        ' below.
        ReDim tb(n)
        For i As Integer = 0 To n
            With tb(i)
                Input(k, .strName) : Input(k, .strName1) : Input(k, .strName2) : Input(k, .intNum) : Input(k, .numMAX)
                Input(k, .intCRLTMAX) : Input(k, .intSpecialP) : Input(k, strIN)
                ' An empty day list leaves AvailableDays as Nothing, matching how it was written.
                If strIN <> "" Then .AvailableDays = Array.ConvertAll(Split(strIN), Function(v) CInt(v))
                ' Arrays get at least 41 group rows and 33 piece slots even when fewer are stored.
                ' With numMAX 5, the piece arrays still run from 0 to 32.
                ReDim .CRLT(Math.Max(40, .intCRLTMAX))
                ReDim .intNKJH(Math.Max(32, .numMAX))
                ReDim .intDnum(Math.Max(32, .numMAX))
                ReDim .intHnum(Math.Max(32, .numMAX))
                .Initialize()
                For j = 0 To .intCRLTMAX
                    Input(k, .CRLT(j).intC) : Input(k, .CRLT(j).intR) : Input(k, .CRLT(j).intL) : Input(k, .CRLT(j).intT)
                    Input(k, .CRLT(j).intSQ) : Input(k, strIN)
                    ' An empty flag string leaves jFlg unchanged.
                    If strIN <> "" Then .CRLT(j).jFlg = strIN.ToCharArray
                Next j
                For j = 1 To .numMAX
                    Input(k, .intNKJH(j).intNum) : Input(k, .intNKJH(j).intKnum) : Input(k, .intNKJH(j).intJnum)
                    Input(k, .intNKJH(j).intHOPT) : Input(k, .intDnum(j)) : Input(k, .intHnum(j))
                Next j
            End With
        Next i
        Return False
    End Function

End Module
