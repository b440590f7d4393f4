' Engine: the child windows, and placing, counting, editing and renumbering timetable data.
Public Class EngineTests

    ' 5 days x 6 hours; classes and rooms 1-3 (１年１..１年３); lessons 数学, ＬＨＲ; teachers 佐藤, 鈴木, 田中.
    Private Shared Sub Build()
        ' Each test starts here: 5 days × 6 hours, with all 30 slots of gintKihon set to 1 before
        ' subInitTBL rebuilds the tables.
        gintDay = 5 : gintHour = 6
        gintKihon.Initialize()
        For d = 1 To 5
            For h = 1 To 6
                gintKihon.NumberMatrix(d, h) = 1
            Next
        Next
        subInitTBL()
        ' Undo recording is on and the three flags are zero. Later tests change gSPFlg and BackFLG
        ' to show how placing and undo recording react.
        ItteModosi.gintItteFLG = 1
        gSPFlg = 0 : gSPFlg2 = 0 : BackFLG = 0
        ' This gives three classes and three rooms. MakeClassesAndRooms counts on that, since
        ' adding four more makes 7.
        subMakeClassRoom(1, 3, "年", 1, 1, False)
        AddRec(Lesson, gintLesson, "数学")
        AddRec(Lesson, gintLesson, "ＬＨＲ")
        AddRec(Teach, gintTeach, "佐藤")
        AddRec(Teach, gintTeach, "鈴木")
        AddRec(Teach, gintTeach, "田中")
    End Sub

    ''' <summary>
    ''' Grows the table by one row. ReDim Preserve keeps the earlier rows, and the new row gets
    ''' intNum equal to its index.
    ''' </summary>
    Private Shared Sub AddRec(ByRef tb() As tblClass, ByRef cnt As Integer, ByVal name As String)
        cnt += 1
        ReDim Preserve tb(cnt)
        tb(cnt).Initialize()
        tb(cnt).intNum = cnt
        tb(cnt).strName = name
    End Sub

    ' A session of n unplaced ordinary periods.
    Private Shared Function AddJ(ByVal c As Integer, ByVal r As Integer, ByVal l As Integer, ByVal t As Integer, ByVal n As Integer) As Integer
        ' The array is kept one slot past the last index. InitTbJYUGYO runs on the grown array
        ' before the new row is filled in.
        LastSessionIndex += 1
        ReDim Preserve Sessions(LastSessionIndex + 1)
        InitTbJYUGYO(Sessions)
        Sessions(LastSessionIndex).intNum = LastSessionIndex
        ' CRLT(0) holds the session's single class, room, lesson and teacher. A 0 in a field
        ' counts as unset; a teacher of 0 is what the log reports as a missing teacher.
        Sessions(LastSessionIndex).CRLT(0) = New tblCRLT With {.intC = c, .intR = r, .intL = l, .intT = t}
        Sessions(LastSessionIndex).numMAX = n
        For m = 1 To n
            ' Period m gets block number m, so each period starts as its own block; tests join
            ' neighbouring periods by giving them equal intJnum. Sessions use kind 10 and
            ' electives kind 30, and lookups such as intLLgetin take the same kind.
            Sessions(LastSessionIndex).intNKJH(m) = New tblNKJH With {.intKnum = m, .intJnum = m, .intHOPT = 10}
        Next
        Return LastSessionIndex
    End Function

    ' An elective of n periods; rows are groups of class, room, lesson, teacher taking part in every period.
    Private Shared Function AddS(ByVal n As Integer, ParamArray crlt() As Integer) As Integer
        ChoiceCount += 1
        ReDim Preserve Sentaku(ChoiceCount + 1)
        InitTbGOUDO(Sentaku)
        Sentaku(ChoiceCount).intNum = ChoiceCount
        Sentaku(ChoiceCount).strName = "選択" & ChoiceCount
        ' Numbers come in groups of four, and integer division drops a trailing partial group. For
        ' example, AddS(1, 1, 1, 2, 3) gives one row: class 1, room 1, lesson 2, teacher 3.
        Sentaku(ChoiceCount).intCRLTMAX = crlt.Length \ 4
        For r = 1 To crlt.Length \ 4
            ' jFlg holds n "○" marks, one per period, so the row takes part in every period.
            Sentaku(ChoiceCount).CRLT(r) = New tblCRLT With {.intC = crlt(4 * r - 4), .intR = crlt(4 * r - 3), .intL = crlt(4 * r - 2), .intT = crlt(4 * r - 1), .jFlg = New String("○"c, n).ToCharArray}
        Next
        Sentaku(ChoiceCount).numMAX = n
        For m = 1 To n
            Sentaku(ChoiceCount).intNKJH(m) = New tblNKJH With {.intKnum = m, .intJnum = m, .intHOPT = 30}
        Next
        Return ChoiceCount
    End Function

    ''' <summary>
    ''' The default of −1 leaves the period's kind as it was; any value of 0 or more replaces it.
    ''' </summary>
    Private Shared Sub Place(ByRef j As TblAllJYUGYO, ByVal m As Integer, ByVal d As Integer, ByVal h As Integer, Optional ByVal hopt As Integer = -1)
        j.intDnum(m) = d
        j.intHnum(m) = h
        If hopt >= 0 Then j.intNKJH(m).intHOPT = hopt
    End Sub

    ''' <summary>
    ''' The cell of record n on day d, hour h in one of the per-class, per-room, per-lesson or
    ''' per-teacher grids.
    ''' </summary>
    Private Shared Function Cell(ByVal g() As tblIn2020, ByVal n As Integer, ByVal d As Integer, ByVal h As Integer) As tblINDH2020
        Return g(n).DDHH(d)(h)
    End Function

    '--- one test per group of routines ---

    ' Whether f is still an MDI child, once the closes have been handled.
    Private Shared Function IsOpen(ByVal f As Form) As Boolean
        ' Messages are pumped ten times with 10 ms pauses so that pending closes finish before the
        ' MDI child list is read.
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
        Return MdiParentForm.Instance.MdiChildren.Contains(f)
    End Function

    <Fact>
    Public Sub ChildWindowsEnableAndClose()
        Build()
        MdiParentForm.Instance.Show()
        Dim a = frmClassA.Instance, l = fmLOG.Instance, p = PrnSetT.Instance
        p.MdiParent = MdiParentForm.Instance
        a.Show() : l.Show() : p.Show()
        ' subEnabledAll(False) disables every child. sfrmEnableALLnMe(a, True) then enables all of
        ' them except a.
        subEnabledAll(False)
        Assert.False(a.Enabled Or l.Enabled)
        sfrmEnableALLnMe(a, True)
        Assert.True(l.Enabled And p.Enabled)
        Assert.False(a.Enabled)
        subEnabledAll(True)
        Assert.True(a.Enabled)
        ' Closes happen in steps: first PrnSetT alone, then everything but fmLOG, then fmLOG as
        ' well, and finally the form that is left.
        subUNLoadSetteiTOnly()
        Assert.False(IsOpen(p))
        Assert.True(IsOpen(a) And IsOpen(l))
        subUNLoadWithoutME("fmLOG")
        Assert.False(IsOpen(a))
        Assert.True(IsOpen(l))
        subUNLoadAllWithOutAI()
        Assert.False(IsOpen(l))
        Dim b = frmClassA.Instance
        b.Show()
        subUNLoadAll()
        Assert.False(IsOpen(b))
        Assert.False(ForceCloseAll)
    End Sub

    <Fact>
    Public Sub RepaintsReachOpenForms()
        Build()
        MdiParentForm.Instance.Show()
        Dim a = frmClassA.Instance
        a.Show()
        ' With gintClass 3, picture 3 is shown. After gintClass drops to 2, the repaint through
        ' sfrmPaintALLnMe hides it.
        sfrmPaintALL()
        Assert.True(a.Picture1(3).Visible)
        Assert.NotNull(a.Picture1(3).Image)
        gintClass = 2
        sfrmPaintALLnMe(fmLOG.Instance, True)
        Assert.False(a.Picture1(3).Visible)
        gintClass = 3
        a.Hide()
        ' Once the form is hidden, FrmTHREAD leaves picture 3 hidden even though gintClass is 3
        ' again.
        FrmTHREAD(a)
        Assert.False(a.Picture1(3).Visible)
        a.Close()
        Dim j1 = AddJ(1, 1, 1, 1, 1)
        Place(Sessions(j1), 1, 1, 1)
        sJSSETALL(False)
        Dim t = frmTeachJA.Instance
        t.Show()
        ' Changing the lesson and refilling the grids is what lets UpdateTJAJS show ＬＨＲ in the
        ' teacher view.
        Sessions(j1).CRLT(0).intL = 2
        sJSSETALL(False)
        UpdateTJAJS()
        Assert.Equal("ＬＨＲ", t.grdTena.Rows(0).Cells(0).Value)
        Sessions(j1).CRLT(0).intL = 1
        sJSSETALL(False)
        ' After the lesson is changed back, repainting this one session is enough to refresh the
        ' grid to 数学.
        sfrmPaintCRLT(Sessions(j1))
        Assert.Equal("数学", t.grdTena.Rows(0).Cells(0).Value)
        t.Close()
    End Sub

    <Fact>
    Public Sub MakeClassesAndRooms()
        Build()
        ' Four grade-2 classes are added, so 3 + 4 = 7 classes and 7 rooms. Each class gets the
        ' room with its own number, e.g. class 6 gets room 6.
        subMakeClassRoom(2, 2, "年", 1, 4, False)
        Assert.Equal(7, gintClass)
        Assert.Equal(7, gintRoom)
        Assert.Equal("２年Ａ", Class_Renamed(6).strName)
        Assert.Equal("2A", Class_Renamed(6).strName2)
        Assert.Equal("２年", Class_Renamed(6).strZoku1)
        Assert.Equal(6, Class_Renamed(6).intRoom)
        Place(Sessions(AddJ(1, 1, 1, 1, 1)), 1, 1, 1)
        sJSSETALL(False)
        ' Six more classes follow (13 in all), and the placement made earlier for class 1 on day
        ' 1, hour 1 is still there.
        subMakeClassRoomTK(0, 1, "年", 1, 0, False, False)
        Assert.Equal(1, Cell(InClass2020, 1, 1, 1).IntNumZero)
        Assert.Equal(13, gintClass)
        Assert.Equal("M１年", Class_Renamed(8).strName)
        Assert.Equal("高３年", Class_Renamed(13).strZoku1)
        Assert.Equal("　　高　　　", Class_Renamed(13).strsCHOOL)
    End Sub

    <Fact>
    Public Sub Colours()
        Build()
        ' Class 3 now has no group, so it takes table colour 1, while classes with a year group
        ' take the year colour. Rooms follow the same rule.
        Class_Renamed(3).strZoku1 = ""
        Lesson(1).strZoku2 = "理科" : Lesson(2).strZoku2 = "理科"
        AddRec(Lesson, gintLesson, "体育")
        subColCRset()
        Assert.Equal(glngNENColor(1), Class_Renamed(1).lngColor)
        Assert.Equal(glngColorTBL(1), Class_Renamed(3).lngColor)
        Assert.Equal(glngNENColor(1), Room(2).lngColor)
        subColLset()
        ' Lessons 1 and 2 share the group 理科 and get table colour 1; lesson 3 has no group and
        ' gets the next colour, 2.
        Assert.Equal(glngColorTBL(1), Lesson(2).lngColor)
        Assert.Equal(glngColorTBL(2), Lesson(3).lngColor)
        subColTset()
        ' Teachers with no group take successive table colours, 1 then 2.
        Assert.Equal(glngColorTBL(1), Teach(1).lngColor)
        Assert.Equal(glngColorTBL(2), Teach(2).lngColor)
    End Sub

    <Fact>
    Public Sub HomeroomTeachersAndTooltips()
        Build()
        ' Teachers 1 and 3 both have room 2, so class 2's homeroom text joins their names with 、
        ' in table order.
        Teach(1).intRoom = 2 : Teach(3).intRoom = 2
        sTanninSet(2)
        Assert.Equal("佐藤、田中", Class_Renamed(2).strZoku3)
        Assert.Equal("ｸﾗｽ:１年２" & vbCrLf & "担任 佐藤、田中" & vbCrLf & "学校区分 " & vbCrLf & "１年", fstrCCOpt(2))
        ' There are only three classes, so class 4 gives an empty string.
        Assert.Equal("", fstrCCOpt(4))
        Room(1).intLEN = 2
        Assert.Equal("教室:１年１、同時収容数 2", fstrRROpt(1))
        Teach(2).optMAX = 4 : Teach(2).optRENBRK = 1 : Teach(2).strZoku4 = "教務"
        Assert.Equal("先生:鈴木" & vbCrLf & "教務" & vbCrLf & "上限 4時間/日", fstrTTOpt(2))
    End Sub

    <Fact>
    Public Sub CopyAndDeleteClass()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 1), j2 = AddJ(2, 2, 1, 2, 1), j3 = AddJ(3, 3, 1, 3, 1)
        Place(Sessions(j3), 1, 2, 2)
        sJSSETALL(False)
        Teach(3).intRoom = 3
        ' CopyClass copies class popCINDEX into popClass and popInClass. The copy is separate:
        ' changing class 3's iOPT afterwards leaves popClass at 1.
        popCINDEX = 3
        CopyClass(False)
        Assert.Equal("１年３", popClass.strName)
        Assert.Equal(1, popInClass.DDHH(2)(2).IntNumZero)
        Class_Renamed(3).iOPT.NumberMatrix(1, 1) = 9
        Assert.Equal(1, popClass.iOPT.NumberMatrix(1, 1))
        ' Deleting class 2 shifts class 3 down to index and number 2 and moves gcurPoint from 3 to
        ' 2. The class-2 session is left with class 0, the class-3 session and its placed cell
        ' move to class 2, and teacher 3's room 3 becomes 2.
        popCINDEX = 2 : gcurPoint = 3
        DELClass()
        Assert.Equal(2, gintClass)
        Assert.Equal(2, gcurPoint)
        Assert.Equal("１年３", Class_Renamed(2).strName)
        Assert.Equal(2, Class_Renamed(2).intNum)
        Assert.Equal(0, Sessions(j2).CRLT(0).intC)
        Assert.Equal(2, Sessions(j3).CRLT(0).intC)
        Assert.Equal(j3, Cell(InClass2020, 2, 2, 2).IntNKJH_AR(1).intNum)
        Assert.Equal(2, Teach(3).intRoom)
        frmClassA.Instance.Close()
    End Sub

    <Fact>
    Public Sub RenumberEveryReference()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 1), j2 = AddJ(2, 2, 2, 3, 1)
        Dim s1 = AddS(1, 1, 1, 2, 3)
        ' After the numbers of teachers 1 and 3 are swapped, ReNumTeach rewrites every reference:
        ' j1 goes from teacher 1 to 3, and j2 and the elective row go from 3 to 1.
        Teach(1).intNum = 3 : Teach(3).intNum = 1
        ReNumTeach()
        Assert.Equal(3, Sessions(j1).CRLT(0).intT)
        Assert.Equal(1, Sessions(j2).CRLT(0).intT)
        Assert.Equal(1, Sentaku(s1).CRLT(1).intT)
        Lesson(1).intNum = 2 : Lesson(2).intNum = 1
        ' Option entries keep their sign while being renumbered: −1 becomes −2 and 2 becomes 1.
        gintOPTKamMAX = 1 : gintOPTKam(1, 1) = -1 : gintOPTKam(2, 1) = 2
        ReNumLesson()
        Assert.Equal(2, Sessions(j1).CRLT(0).intL)
        Assert.Equal(1, Sentaku(s1).CRLT(1).intL)
        Assert.Equal(-2, gintOPTKam(1, 1))
        Assert.Equal(1, gintOPTKam(2, 1))
        ' Room 1 becomes 2 in class 1. Class 3 refers to room 5, past the three rooms, so it ends
        ' as 0.
        Room(1).intNum = 2 : Room(2).intNum = 1 : Class_Renamed(3).intRoom = 5
        ReNumRoom()
        Assert.Equal(2, Sessions(j1).CRLT(0).intR)
        Assert.Equal(2, Class_Renamed(1).intRoom)
        Assert.Equal(0, Class_Renamed(3).intRoom)
        Class_Renamed(1).intNum = 3 : Class_Renamed(3).intNum = 1
        ReNumClass()
        Assert.Equal(3, Sessions(j1).CRLT(0).intC)
        Assert.Equal(3, Sentaku(s1).CRLT(1).intC)
        Place(Sessions(j1), 1, 1, 1) : Place(Sentaku(s1), 1, 4, 4)
        AddS(1, 2, 2, 2, 2)
        sJSSETALL(False)
        ' After sessions 1 and 2 are swapped, ReNumJyugyo sets each intNum to its index and
        ' rewrites the placed cell. Class 3 at day 1, hour 1 then points at 2.
        Dim w = Sessions(1) : Sessions(1) = Sessions(2) : Sessions(2) = w
        ReNumJyugyo()
        Assert.Equal(2, Sessions(2).intNum)
        Assert.Equal(2, Cell(InClass2020, 3, 1, 1).IntNKJH_AR(1).intNum)
        w = Sentaku(1) : Sentaku(1) = Sentaku(2) : Sentaku(2) = w
        ' The same happens for electives. Teacher 1's cell at day 4, hour 4 now points at elective
        ' 2.
        ReNumSJyugyo(ChoiceCount)
        Assert.Equal(2, Sentaku(2).intNum)
        Assert.Equal(2, Cell(InTeach2020, 1, 4, 4).IntNKJH_AR(1).intNum)
    End Sub

    <Fact>
    Public Sub RemoveFromSessionsAndElectives()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 1), j2 = AddJ(2, 2, 1, 2, 1)
        AddS(1, 1, 1, 1, 1)
        Dim s2 = AddS(1, 2, 2, 1, 2, 3, 3, 1, 3)
        Place(Sentaku(s2), 1, 3, 3)
        ' Every session using teacher 1 is removed, and the remaining session moves up to index 1.
        JyugyoEditAt(New tblCRLT With {.intT = 1})
        Assert.Equal(1, LastSessionIndex)
        Assert.Equal(2, Sessions(1).CRLT(0).intC)
        ' Rows whose class is 1 or whose teacher is 2 are removed. Elective 1 loses its only row
        ' and is dropped, and elective 2 keeps only its class-3 row and moves to index 1. The
        ' class-3 placement stays; the class-2 one is gone.
        SentakuEditAt(New tblCRLT With {.intC = 1, .intT = 2})
        Assert.Equal(1, ChoiceCount)
        Assert.Equal(1, Sentaku(1).intCRLTMAX)
        Assert.Equal(3, Sentaku(1).CRLT(1).intC)
        Assert.Equal(1, Cell(InClass2020, 3, 3, 3).IntNumZero)
        Assert.Equal(0, Cell(InClass2020, 2, 3, 3).IntNumZero)
        ' The flags pick the field to clear in the order class, room, lesson, teacher; here only
        ' the teacher is cleared. Sessions and electives stay, but the elective's placement is
        ' lifted.
        ERASE_BY_CRLT(False, False, False, True)
        Assert.Equal(0, Sessions(1).CRLT(0).intT)
        Assert.Equal(2, Sessions(1).CRLT(0).intC)
        Assert.Equal(0, Sentaku(1).CRLT(1).intT)
        Assert.Equal(0, Sentaku(1).intDnum(1))
    End Sub

    <Fact>
    Public Sub SplitInsertAndHomeroomMove()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 3)
        ' Period 3 joins block 2, so periods 2 and 3 form one block. fJSplit moves that block into
        ' new session 2, returns 0 and sets JJ to the new index; the placed hour of the block's
        ' second period goes with it.
        Sessions(j1).intNKJH(3).intJnum = 2
        Place(Sessions(j1), 2, 1, 1) : Place(Sessions(j1), 3, 1, 2)
        Dim JJ = j1, Jn = 2
        Assert.Equal(0, fJSplit(JJ, Jn))
        Assert.Equal(2, JJ)
        Assert.Equal(1, Sessions(j1).numMAX)
        Assert.Equal(2, Sessions(2).numMAX)
        Assert.Equal(2, Sessions(2).intHnum(2))
        ' fJSplit2 splits period 2 off session 2 into a new session 3.
        JJ = 2 : Dim KN = 2
        Assert.Equal(0, fJSplit2(JJ, KN))
        Assert.Equal(3, LastSessionIndex)
        Assert.Equal(2, Sessions(3).intHnum(1))
        Assert.Equal(1, Sessions(2).numMAX)
        ' Clones of sessions 1 and 2 go in from index 4. The count is then set to 5 so that the
        ' next AddJ lands at 6.
        AddJyuGyoRange({tJYUGYOClones(Sessions(1)), tJYUGYOClones(Sessions(2))}, 4)
        Assert.Equal(1, Sessions(5).CRLT(0).intC)
        LastSessionIndex = 5
        Dim lhr = AddJ(2, 2, 2, 3, 1), lhr1 = AddJ(1, 1, 2, 1, 1)
        Dim s = AddS(1, 1, 1, 2, 1, 2, 2, 2, 2)
        ' In rows of lesson 2, class 1 loses teacher 1 and class 2 receives it. The lesson-1
        ' session keeps its teacher.
        sSJTanninCHG(1, 1, 2)
        Assert.Equal(0, Sessions(lhr1).CRLT(0).intT)
        Assert.Equal(1, Sessions(lhr).CRLT(0).intT)
        Assert.Equal(1, Sessions(1).CRLT(0).intT)
        Assert.Equal(0, Sentaku(s).CRLT(1).intT)
        Assert.Equal(1, Sentaku(s).CRLT(2).intT)
    End Sub

    <Fact>
    Public Sub PlaceCountAndLog()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 3), j2 = AddJ(2, 2, 1, 0, 1)
        Place(Sessions(j1), 1, 1, 1) : Place(Sessions(j1), 3, 2, 3, 20)
        Dim s1 = AddS(1, 1, 3, 1, 2, 2, 3, 2, 3)
        Place(Sentaku(s1), 1, 3, 2)
        sJSSETALL(False)
        Assert.Equal(j1, Cell(InTeach2020, 1, 2, 3).IntNKJH_AR(1).intNum)
        Assert.Equal(1, Cell(InLesson2020, 1, 1, 1).IntNumZero)
        Assert.Equal(1, Cell(InRoom2020, 3, 3, 2).IntNumZero)
        Assert.Equal(30, Cell(InClass2020, 2, 3, 2).IntNKJH_AR(1).intHOPT)
        ' sJSSETALL leaves 4 placed and 1 remaining. NOKORI(0).intNum carries that count, and the
        ' entries from index 1 list the unplaced periods, here period 2 of j1.
        Assert.Equal(4, gintKOMA)
        Assert.Equal(1, gintNOKORI)
        Assert.Equal(1, AIgogo.NOKORI(0).intNum)
        Assert.Equal(2, AIgogo.NOKORI(1).intK)
        sCountKOMA()
        ' sCountKOMA, run afterwards, gives 5 placed and 2 remaining.
        Assert.Equal(5, gintKOMA)
        Assert.Equal(2, gintNOKORI)
        gintLCNT = 0
        CountTjikan()
        Assert.Equal(2, Tjikan(1, 1))
        Assert.Equal(1, Tjikan(3, 2))
        fmLOG.Instance.Text1.Text = ""
        ' The teacherless session on row 2 is logged and counted in errJUGYO, and placements are
        ' lifted: j1's day is 0 again.
        sJSoutALL()
        Assert.Equal(1, AIgogo.errJUGYO)
        Assert.Equal("先生が未設定(空白)の授業があります（2行目： クラス=１年２：教室=１年２：科目=数学）" & vbCrLf, fmLOG.Instance.Text1.Text)
        Assert.Equal(0, Sessions(j1).intDnum(1))
        ' sJSoutAllZ brings the period counts of sessions and electives to 0.
        sJSoutAllZ()
        Assert.Equal(0, Sessions(j1).numMAX)
        Assert.Equal(0, Sentaku(s1).numMAX)
    End Sub

    <Fact>
    Public Sub LookupsAndSorts()
        Build()
        Dim j1 = AddJ(3, 3, 1, 1, 1), j2 = AddJ(1, 1, 2, 2, 1), j3 = AddJ(2, 2, 1, 3, 1)
        Dim s1 = AddS(1, 1, 1, 1, 2, 2, 2, 2, 2)
        Place(Sessions(j1), 1, 1, 1) : Place(Sentaku(s1), 1, 1, 2)
        sJSSETALL(False)
        ' Sorting by class leaves the count entry at index 0 (class 0) and then classes 1 and 2.
        SsortNokori(1)
        Assert.Equal({0, 1, 2}, Array.ConvertAll(AIgogo.NOKORI, Function(x) x.intC))
        Dim CC = 0, RR = 0, LL = 0, TT = 0, JJ = 0, SS = 0
        Assert.Equal(1, subiCTNSet(Cell(InClass2020, 3, 1, 1), Nothing, 3, CC, RR, LL, TT, JJ, SS))
        Assert.Equal(j1, JJ)
        TT = 2
        Assert.Equal(1, subiCTNSet(Cell(InTeach2020, 2, 1, 2), Nothing, 1, CC, RR, LL, TT, JJ, SS))
        Assert.Equal(s1, SS)
        Dim iCTN(8) As Integer
        iCTN(1) = 3 : iCTN(2) = 5 : iCTN(3) = 7
        ' 7 moves to the front and the entries before it shift back: {3, 5, 7} becomes {7, 3, 5}.
        subiCTNINC(7, iCTN)
        Assert.Equal({7, 3, 5}, {iCTN(1), iCTN(2), iCTN(3)})
        Assert.Equal(2, intLLgetin(j2, 10, 1, 1, 1, 0))
        Assert.Equal(2, intLLgetin(s1, 30, 1, 1, 1, 2))
        Assert.Equal(2, intCCgetin(s1, 30, 1, 1, 2, 2))
        gintSSName = 1
        Assert.Equal("数学、ＬＨＲ", fstrSSName(s1, 1, 2, 0, 0))
        Assert.Equal("選択1", fstrSSName(s1, 1, 3, 0, 0))
        Dim f() As Integer = {0, 3, 5, 3, 0}
        ' Duplicates and zeros are dropped, and the distinct values are packed from index 1. Index
        ' 0 receives their count, so {0, 3, 5, 3, 0} becomes {2, 3, 5, 0, 0}.
        sDBLCheck(f)
        Assert.Equal({2, 3, 5, 0, 0}, f)
        Dim s2 = AddS(1, 1, 1, 1, 1)
        Assert.Equal(1, funSComp(Sentaku(s1), Sentaku(s2), 1))
        Assert.Equal(0, funSComp(Sentaku(s2), Sentaku(s1), 1))
        sLessonSQSet()
        ' sLessonSQSet gives session j3 the sequence number 2 and the elective's first row 3.
        Assert.Equal(2, Sessions(j3).CRLT(0).intSQ)
        Assert.Equal(3, Sentaku(s1).CRLT(1).intSQ)
    End Sub

    <Fact>
    Public Sub CombosAndTextHelpers()
        Build()
        Teach(1).strZoku2 = "国語" : Teach(2).strZoku2 = "数学" : Teach(3).strZoku2 = "国語"
        Teach(2).strZoku4 = "教務"
        Dim f As New Form, cb As New ComboBox, tip As New Label With {.Name = "ToolTip1"}
        f.Controls.Add(cb) : f.Controls.Add(tip)
        sComb1Set(cb, "")
        ' The list is a blank entry followed by each distinct teacher group once, and the tip text
        ' tells that groups were found.
        Assert.Equal({"", "国語", "数学"}, cb.Items.Cast(Of String).ToArray)
        Assert.Equal("登録されている科コメントにチェックをつけます", tip.Text)
        sComb1LSNSet(cb, "")
        Assert.Equal(2, cb.Items.Count)
        sComb3Set(cb, "")
        Assert.Equal({"", "", "教務"}, cb.Items.Cast(Of String).ToArray)
        SCombSetTCR(cb, 1, 2)
        Assert.Equal("１年３", cb.SelectedItem)
        Array.Clear(gstrDay, 0, gstrDay.Length)
        gstrDay(1) = "月" : gstrDay(2) = "火"
        SCombSetDays(cb, "火")
        Assert.Equal(1, cb.SelectedIndex)
        sComb2Set(cb, "中２年")
        Assert.Equal(8, cb.SelectedIndex)
        Dim col As New DataGridViewComboBoxColumn
        sComb2Set(col, "")
        Assert.Equal(20, col.Items.Count)
        ' fSTRNW turns the text full-width and pads it with full-width spaces to the given width.
        Assert.Equal("ＡＢ　　", fSTRNW("AB", 4))
        ' fsMTrim removes both half-width and full-width spaces wherever they are, not just at the
        ' ends.
        Assert.Equal("abc", fsMTrim(" a　b c "))
        Dim t As New REMOVEcrlfTextBox With {.Text = "abc"}
        f.Controls.Add(t)
        Text_Sel(t)
        Assert.Equal(3, t.SelectionLength)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub DaysAndHoursAboveNormal()
        Build()
        gintDay = 20 : gintHour = 18
        ' With 20 days and 18 hours, the first bound of gintobiNum is 20; with 5 days and 17 hours
        ' it is 17. gstrDay stays at 20 when the day count falls.
        InitDayAndHour()
        Assert.Equal(20, gintobiNum.GetUpperBound(0))
        Assert.Equal(21, gintobiNum.GetUpperBound(1))
        Assert.Equal(20, gstrDay.GetUpperBound(0))
        Assert.Equal(18, gstrHour.GetUpperBound(0))
        Assert.Equal(20, TenaARI.iNM.GetUpperBound(0))
        Assert.Equal(18, gintMASK.iNM.GetUpperBound(1))
        gintDay = 5 : gintHour = 17
        InitDayAndHour()
        Assert.Equal(17, gintobiNum.GetUpperBound(0))
        Assert.Equal(20, gstrDay.GetUpperBound(0))
    End Sub

    '--- rules those routines rest on ---

    <Fact>
    Public Sub Placing_DemotesUnplacedFixed_AcceptsFlaggedTeacher_WritesBlocks_LiftsElectives()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 3), j2 = AddJ(2, 2, 1, 0, 1)
        ' Period 1 has kind 27 but is not placed, so it is demoted to 17 and listed first among
        ' the remaining periods.
        Sessions(j1).intNKJH(1).intHOPT = 27
        Sessions(j1).intNKJH(3).intJnum = 2
        Place(Sessions(j1), 2, 1, 3) : Place(Sessions(j1), 3, 1, 4)
        ' A placement on day −1 is lifted and the period joins the remaining list.
        Place(Sessions(j2), 1, -1, 2)
        gSPFlg = 5
        Dim s1 = AddS(1, 1, 1, 1, 1)
        ' With gSPFlg 5, the elective's kind 25 becomes 35 and its placement is lifted.
        Place(Sentaku(s1), 1, 2, 2, 25)
        sJSSETALL(False)
        Assert.Equal(17, Sessions(j1).intNKJH(1).intHOPT)
        Assert.Equal(j1, AIgogo.NOKORI(1).intNum)
        Assert.Equal(1, Cell(InClass2020, 1, 1, 4).IntNumZero)
        Assert.Equal(0, Sessions(j2).intDnum(1))
        Assert.Equal(j2, AIgogo.NOKORI(2).intNum)
        Assert.Equal(35, Sentaku(s1).intNKJH(1).intHOPT)
        Assert.Equal(0, Sentaku(s1).intDnum(1))
        Assert.Equal(3, gintKOMA)
        ' A second pass counts 4 placed and lists 3 remaining.
        sJSSETALL(False)
        Assert.Equal(4, gintKOMA)
        Assert.Equal(3, AIgogo.NOKORI(0).intNum)
    End Sub

    <Fact>
    Public Sub Log_TooManyPeriodsUnlessTwoPerDay_IncompleteElectiveOnce()
        Build()
        ' With gintONAJI 1, a six-period session in five days is logged as too many. An elective
        ' row with class 0 is logged once, and errSJUGYO ends at 2.
        gintONAJI = 1
        Dim j1 = AddJ(1, 1, 1, 1, 6)
        AddS(1, 0, 1, 1, 1, 0, 2, 2, 2)
        fmLOG.Instance.Text1.Text = ""
        sJSoutALL()
        Assert.Equal(2, AIgogo.errSJUGYO)
        Assert.Equal("授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（1行目： クラス=１年１：教室=１年１：科目=数学：先生=佐藤）" & vbCrLf &
                     "クラスが未設定(空白)の選択合同展開ＴＴ授業があります（選択1： 教室=１年１：科目=数学：先生=佐藤）" & vbCrLf, fmLOG.Instance.Text1.Text)
        ' Once the lesson allows two a day, the too-many message no longer appears.
        Lesson(1).int2PerDay = 1 : Sessions(j1).AvailableDays = {1}
        fmLOG.Instance.Text1.Text = ""
        sJSoutALL()
        Assert.DoesNotContain("授業時数", fmLOG.Instance.Text1.Text)
    End Sub

    <Fact>
    Public Sub Counting_KindsFollowOptions_EmptyTeachersGiveZeroTable()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 2), j2 = AddJ(1, 1, 2, 1, 1), j3 = AddJ(2, 2, 1, 1, 1)
        ' The special flag moves j3 from the second column to the third when gintLSPCNT is 1: {3,
        ' 3, 0} becomes {3, 2, 1}. An elective with no rows adds nothing.
        Sessions(j3).intSpecialP = 1
        Place(Sessions(j1), 1, 1, 1) : Place(Sessions(j1), 2, 2, 1) : Place(Sessions(j2), 1, 3, 1) : Place(Sessions(j3), 1, 4, 1)
        AddS(1, 3, 3, 1, 2)
        Sentaku(1).intCRLTMAX = 0
        sJSSETALL(False)
        gintLCNT = 1 : gintLSPCNT = 0
        CountTjikan()
        Assert.Equal({3, 3, 0}, {Tjikan(1, 0), Tjikan(1, 1), Tjikan(1, 2)})
        gintLCNT = 0 : gintLSPCNT = 1
        CountTjikan()
        Assert.Equal({3, 2, 1}, {Tjikan(1, 0), Tjikan(1, 1), Tjikan(1, 2)})
        sCountKOMA()
        Assert.Equal(5, gintKOMA)
        Assert.Equal(0, gintNOKORI)
        ' With no teachers, the table comes back zero.
        gintTeach = 0
        CountTjikan()
        Assert.Equal(0, Tjikan(1, 0))
    End Sub

    <Fact>
    Public Sub Editing_ZeroFieldsNeverMatch_ErasedCategoryLeavesRemainingList()
        Build()
        Dim j1 = AddJ(1, 1, 1, 0, 1)
        AddS(1, 2, 2, 2, 2)
        ' A filter with every field 0 removes nothing, and a class filter of 3 does not touch a
        ' row of class 2.
        JyugyoEditAt(New tblCRLT)
        Assert.Equal(1, LastSessionIndex)
        SentakuEditAt(New tblCRLT With {.intC = 3})
        Assert.Equal(1, ChoiceCount)
        Assert.Equal(1, Sentaku(1).intCRLTMAX)
        gSPFlg = 5
        sJSSETALL(False)
        ' Only the class field is cleared, in the sessions and in the remaining list; rooms keep
        ' their values.
        ERASE_BY_CRLT(True, False, False, False)
        Assert.Equal(0, AIgogo.NOKORI(1).intC)
        Assert.Equal(1, AIgogo.NOKORI(1).intR)
        Assert.Equal(0, Sessions(j1).CRLT(0).intC)
        Assert.Equal(2, Sentaku(1).CRLT(1).intR)
    End Sub

    <Fact>
    Public Sub Renumbering_RecordsUndoOnlyWhenOnAndKeepsTheLimit()
        Build()
        AddJ(1, 1, 1, 1, 1)
        ' With undo off, nothing is recorded. With it on, at most ItteTMAX entries (2) are kept,
        ' the newest numbered with ItteCount. Entry 1 holds the table from before the name change.
        ItteModosi.gintItteFLG = 0
        ReNumTeach()
        Assert.Equal(0, ItteT(0).Index)
        ItteModosi.gintItteFLG = 1 : ItteTMAX = 2 : ItteCount = 7
        ReNumTeach() : ReNumTeach()
        Teach(1).strName = "x"
        ReNumTeach()
        Assert.Equal(2, ItteT(0).Index)
        Assert.Equal(7, ItteT(2).ItteNo)
        Assert.Equal("佐藤", CType(ItteT(1).Data, tblClass())(1).strName)
        Assert.Equal(3, ItteJ(0).Index)
        ' With BackFLG 1, ReNumTeach records nothing, so ItteJ stays at 3.
        BackFLG = 1
        ReNumTeach()
        Assert.Equal(3, ItteJ(0).Index)
    End Sub

    <Fact>
    Public Sub Splitting_WholeSessionStays_Split2RebuildsBlocksThatStillCount()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 2)
        ' Both periods form block 1, so splitting it would leave nothing behind. fJSplit returns 1
        ' and adds no session.
        Sessions(j1).intNKJH(2).intJnum = 1
        Dim JJ = j1, Jn = 1
        Assert.Equal(1, fJSplit(JJ, Jn))
        Assert.Equal(1, LastSessionIndex)
        Dim j2 = AddJ(1, 1, 1, 1, 5)
        Place(Sessions(j2), 1, 1, 3) : Place(Sessions(j2), 2, 1, 4) : Place(Sessions(j2), 3, 1, 5) : Place(Sessions(j2), 4, 2, 1) : Place(Sessions(j2), 5, 3, 1)
        JJ = j2 : Dim KN = 5
        fJSplit2(JJ, KN)
        ' Periods 1 to 3 sit in hours 3 to 5 of day 1 and come out as kinds 11, 12 and 13. Period
        ' 4, alone on day 2, comes out as 10.
        Assert.Equal({11, 12, 13, 10}, Array.ConvertAll(Sessions(j2).intNKJH, Function(x) x.intHOPT).Skip(1).Take(4).ToArray)
        sCountKOMA()
        Assert.Equal(4, gintKOMA)
        Dim j3 = AddJ(1, 1, 1, 1, 4)
        Sessions(j3).intNKJH(3).intJnum = 2
        sCountKOMA()
        Dim counts = {gintKOMA, gintNOKORI}
        JJ = j3 : Jn = 2
        fJSplit(JJ, Jn)
        ' Block 2 (periods 2 and 3) goes to a new session. The periods that stay are renumbered as
        ' blocks 1 and 2, and the totals from sCountKOMA do not change.
        Assert.Equal({1, 2}, {Sessions(j3).intNKJH(1).intJnum, Sessions(j3).intNKJH(2).intJnum})
        sCountKOMA()
        Assert.Equal(counts, {gintKOMA, gintNOKORI})
    End Sub

    <Fact>
    Public Sub Lookups_LowestEntryWins_ContainedNamesSkipped_OldestDrops()
        Build()
        Dim j1 = AddJ(1, 1, 1, 1, 1), j2 = AddJ(1, 2, 2, 2, 1)
        Place(Sessions(j1), 1, 1, 1) : Place(Sessions(j2), 1, 1, 1)
        sJSSETALL(False)
        Dim CC = 0, RR = 0, LL = 0, TT = 0, JJ = 0, SS = 0
        ' Two sessions share the cell, and the lower index, j1, is the one returned.
        Assert.Equal(1, subiCTNSet(Cell(InClass2020, 1, 1, 1), Nothing, 3, CC, RR, LL, TT, JJ, SS))
        Assert.Equal(j1, JJ)
        ' Session 3 does not exist, so the result is 0.
        Assert.Equal(0, intLLgetin(3, 10, 1, 1, 1, 0))
        Lesson(1).strName = "数学A"
        AddRec(Lesson, gintLesson, "数学")
        Dim s = AddS(1, 1, 1, 1, 1, 2, 2, 3, 1)
        gintSSName = 1
        ' 数学 is contained in 数学A and is skipped, so only 数学A is shown. With gintSSName 0 the
        ' elective's own name is used.
        Assert.Equal("数学A", fstrSSName(s, 1, 1, 0, 0))
        gintSSName = 0
        Assert.Equal("選択1", fstrSSName(s, 1, 1, 0, 0))
        Dim iCTN() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8}
        subiCTNINC(0, iCTN)
        Assert.Equal(1, iCTN(1))
        subiCTNINC(9, iCTN)
        ' 9 goes in at the front and the last entry drops: {0, 1, …, 8} becomes {9, 9, 1, …, 7}. A
        ' value of 0 changes nothing.
        Assert.Equal({9, 9, 1, 2, 3, 4, 5, 6, 7}, iCTN)
        Dim s2 = AddS(1, 2, 2, 2, 1)
        Assert.Equal(1, funSComp(Sentaku(s2), Sentaku(s), 1))
        Dim before = AIgogo.NOKORI
        SsortNokori(0)
        ' A sort key of 0 leaves the same array object in place.
        Assert.Same(before, AIgogo.NOKORI)
    End Sub

    <Fact>
    Public Sub Colours_RunsKeepColourAcrossYearColoured_GroupsMatchTrimmed()
        Build()
        Class_Renamed(1).strZoku1 = "大１年" : Class_Renamed(3).strZoku1 = ""
        ' Class 1's group 大１年 gets table colour 1, class 2 keeps the year colour, and class 3,
        ' with an empty group, also gets colour 1.
        subColCset()
        Assert.Equal(glngColorTBL(1), Class_Renamed(1).lngColor)
        Assert.Equal(glngNENColor(1), Class_Renamed(2).lngColor)
        Assert.Equal(glngColorTBL(1), Class_Renamed(3).lngColor)
        ' Groups match after trimming, so 理科 with a trailing space still gives a shared colour.
        Lesson(1).strZoku2 = "理科 " : Lesson(2).strZoku2 = "理科 "
        subColLset()
        Assert.Equal(Lesson(1).lngColor, Lesson(2).lngColor)
        Teach(1).strZoku2 = "理科 " : Teach(2).strZoku2 = "理科 "
        subColTset()
        Assert.Equal(Teach(1).lngColor, Teach(2).lngColor)
    End Sub

    <Fact>
    Public Sub Names_PatternFlagsAndGradesBeyondTheLimit()
        Build()
        GintNEN_MAX = 1
        ' Grade 2 lies past GintNEN_MAX 1, so its classes get the group ほか. No rooms are added
        ' here, and gintRoom stays 3.
        subMakeClassRoom(2, 1, "", 3, 7, False, False)
        GintNEN_MAX = 6
        Assert.Equal("１一１一Ａ", Class_Renamed(4).strName)
        Assert.Equal("ほか", Class_Renamed(5).strZoku1)
        Assert.Equal(3, gintRoom)
        subMakeClassRoomTK(0, 1, "", 3, 1, False, False)
        Assert.Equal("１１", Class_Renamed(6).strName)
        Assert.Equal("一１", Class_Renamed(9).strName)
    End Sub

    <Fact>
    Public Sub Combos_FallBackAndLeaveTheTipWhenEmpty_TextCutsShort()
        Build()
        Dim f As New Form, cb As New ComboBox, tip As New Label With {.Name = "ToolTip1"}
        f.Controls.Add(cb) : f.Controls.Add(tip)
        sComb1Set(cb, "")
        Assert.Equal("科コメントの登録がありませんでした", tip.Text)
        ' A class index of 0 leaves nothing selected. 大学 selects index 1, and Nothing selects
        ' index 0.
        SCombSetTCR(cb, 0, 5)
        Assert.Equal(-1, cb.SelectedIndex)
        sComb2Set(cb, "大学")
        Assert.Equal(1, cb.SelectedIndex)
        sComb2Set(cb, Nothing)
        Assert.Equal(0, cb.SelectedIndex)
        ' A width of 30 still gives a 23-character result.
        Assert.Equal(23, fSTRNW("AB", 30).Length)
        gintTeach = 0 : gintLesson = 0 : tip.Text = "t"
        ' With no teachers or lessons the list holds one item, and the tip text keeps its old
        ' value.
        sComb1Set(cb, "")
        Assert.Equal(1, cb.Items.Count)
        Assert.Equal("t", tip.Text)
        ' an empty list leaves each box usable
        Assert.True(cb.Enabled)
        sComb1LSNSet(cb, "")
        Assert.True(cb.Enabled)
        sComb3Set(cb, "")
        Assert.True(cb.Enabled)
        f.Dispose()
    End Sub

End Class
