' Assigns display colours to classes, rooms, lessons and teachers, builds class and room entries
' from naming options, selects a text box's contents, and renumbers lesson occurrences. Every
' colour routine takes two passes. The first pass matches a label against a lookup list: classes
' and rooms use strZoku1 against YearNames and take glngNENColor, while lessons and teachers share
' gstrColor and take glngColorTBL. The second pass gives entries still at colour 0 a glngColorTBL
' slot per run of equal leading characters. The class builders write strZoku1 from YearNames, so a
' later colour pass gives the generated classes their year colour.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Colours every class in Class_Renamed(1..gintClass), so gintClass must be within the array
    ''' bounds; index 0 is not touched.
    ''' </summary>
    Friend Sub subColCset()

        Dim i, j As Integer
        Dim strP As String

        'クラス

        For i = 1 To gintClass

            ' Zero means "no colour yet" for the block pass below, so a year whose glngNENColor
            ' entry is 0 also falls through to block colouring.
            Class_Renamed(i).lngColor = 0

            '年度未設定

            If Trim(Class_Renamed(i).strZoku1) <> "" Then
                ' Only the first 19 YearNames entries are compared, and the first match wins.
                For j = 1 To 19
                    If Trim(Class_Renamed(i).strZoku1) = YearNames(j) Then
                        Class_Renamed(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If

        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        ' The block pass numbers palette slots from 1, so j is reset after being used as the year
        ' loop counter.
        j = 0
        For i = 1 To gintClass

            If Class_Renamed(i).lngColor = 0 Then

                ' Only runs of consecutive uncoloured entries with the same first character share
                ' a slot, compared with the previous uncoloured entry. For example, uncoloured
                ' names "1A", "1B", "2A", "1C" get slots 1, 1, 2, 3.
                If Microsoft.VisualBasic.Left(Class_Renamed(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Class_Renamed(i).strName, 1)
                    j = j + 1
                    ' Slots cycle 1..32, so a 33rd block reuses glngColorTBL(1).
                    If j > 32 Then j = 1
                End If

                Class_Renamed(i).lngColor = glngColorTBL(j)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Same two-pass scheme as subColCset, applied to Room(1..gintRoom).
    ''' </summary>
    Friend Sub subColRset()
        Dim i, j As Integer
        Dim strP As String

        '教室

        For i = 1 To gintRoom

            Room(i).lngColor = 0

            '年度未設定

            If Trim(Room(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Room(i).strZoku1) = YearNames(j) Then
                        Room(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If

        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        j = 0
        For i = 1 To gintRoom

            If Room(i).lngColor = 0 Then

                If Microsoft.VisualBasic.Left(Room(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Room(i).strName, 1)
                    j = j + 1
                    If j > 32 Then j = 1
                End If

                Room(i).lngColor = glngColorTBL(j)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Colours lessons by strZoku2 label first, giving each distinct trimmed label its own palette
    ''' slot in order of first appearance. The remaining lessons are then coloured by
    ''' leading-character blocks.
    ''' </summary>
    Friend Sub subColLset()
        Dim i, j, k As Integer
        Dim strP As String

        '教科
        j = 0
        ' gstrColor is shared with subColTset, so it is cleared here to keep labels from an
        ' earlier call from matching.
        For i = 0 To 32
            gstrColor(i) = ""
        Next i

        For i = 1 To gintLesson

            Lesson(i).lngColor = 0

            If Trim(Lesson(i).strZoku2) <> "" Then
                ' The search covers slots 0..j. Slot 0 stays "" and a non-blank trimmed label can
                ' never equal it, so matches come only from slots 1..j.
                For k = 0 To j
                    If Trim(Lesson(i).strZoku2) = gstrColor(k) Then
                        Lesson(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k

                ' Still 0 means the label is new, or its matched slot holds colour 0; either way
                ' it is stored as a new label.
                If Lesson(i).lngColor = 0 Then
                    ' j stops at 32. From then on every new label overwrites gstrColor(32) and
                    ' takes glngColorTBL(32), so all labels beyond the 32nd share one colour.
                    If j < 32 Then j = j + 1

                    gstrColor(j) = Trim(Lesson(i).strZoku2)
                    Lesson(i).lngColor = glngColorTBL(j)

                End If

            End If
        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        ' j is not reset here, so block colours start after the last label slot. For example, with
        ' 3 labels in slots 1..3, the first uncoloured block gets slot 4, and slot 32 wraps to 1.
        For i = 1 To gintLesson

            If Lesson(i).lngColor = 0 Then

                If Microsoft.VisualBasic.Left(Lesson(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Lesson(i).strName, 1)
                    j = j + 1
                    If j > 32 Then j = 1
                End If

                Lesson(i).lngColor = glngColorTBL(j)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Teacher counterpart of subColLset over Teach(1..gintTeach), reusing and clearing the same
    ''' gstrColor table and the same slot rules.
    ''' </summary>
    Friend Sub subColTset()
        '先生色
        Dim i, j, k As Integer
        Dim strP As String

        '教科
        j = 0
        For i = 0 To 32
            gstrColor(i) = ""
        Next i

        For i = 1 To gintTeach

            Teach(i).lngColor = 0

            If Trim(Teach(i).strZoku2) <> "" Then
                For k = 0 To j
                    If Trim(Teach(i).strZoku2) = gstrColor(k) Then
                        Teach(i).lngColor = glngColorTBL(k)
                        Exit For
                    End If
                Next k

                If Teach(i).lngColor = 0 Then
                    If j < 32 Then j = j + 1

                    gstrColor(j) = Trim(Teach(i).strZoku2)
                    Teach(i).lngColor = glngColorTBL(j)

                End If

            End If
        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        For i = 1 To gintTeach

            If Teach(i).lngColor = 0 Then

                If Microsoft.VisualBasic.Left(Teach(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Teach(i).strName, 1)
                    j = j + 1
                    If j > 32 Then j = 1
                End If

                Teach(i).lngColor = glngColorTBL(j)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Runs the class pass of subColCset and then the room pass of subColRset in one call, with the
    ''' same results as calling both.
    ''' </summary>
    Friend Sub subColCRset()
        Dim i, j As Integer
        Dim strP As String

        'クラス

        For i = 1 To gintClass

            Class_Renamed(i).lngColor = 0

            '年度未設定

            If Trim(Class_Renamed(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Class_Renamed(i).strZoku1) = YearNames(j) Then
                        Class_Renamed(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If

        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        j = 0
        For i = 1 To gintClass

            If Class_Renamed(i).lngColor = 0 Then

                If Microsoft.VisualBasic.Left(Class_Renamed(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Class_Renamed(i).strName, 1)
                    j = j + 1
                    If j > 32 Then j = 1
                End If

                Class_Renamed(i).lngColor = glngColorTBL(j)

            End If

        Next


        '教室

        For i = 1 To gintRoom

            Room(i).lngColor = 0

            '年度未設定

            If Trim(Room(i).strZoku1) <> "" Then
                For j = 1 To 19
                    If Trim(Room(i).strZoku1) = YearNames(j) Then
                        Room(i).lngColor = glngNENColor(j)
                        Exit For
                    End If
                Next j
            End If

        Next i

        'ブロックの先頭語句で色を設定

        strP = ""
        ' j is reset so room blocks restart at slot 1 and don't continue numbering from the class
        ' blocks.
        j = 0
        For i = 1 To gintRoom

            If Room(i).lngColor = 0 Then

                If Microsoft.VisualBasic.Left(Room(i).strName, 1) <> strP Then
                    strP = Microsoft.VisualBasic.Left(Room(i).strName, 1)
                    j = j + 1
                    If j > 32 Then j = 1
                End If

                Room(i).lngColor = glngColorTBL(j)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends iNen × iCls classes after the existing gintClass entries, each named grade part
    ''' &amp; strH &amp; class part. When replaceRoom is True, it also appends one matching room per
    ''' class after the existing gintRoom entries. The InClass2020 and InRoom2020 arrays are grown
    ''' in step, one element per new class or room.
    ''' </summary>
    Public Sub subMakeClassRoom(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional ByVal replaceRoom As Boolean = True)

        ' Any runtime error in this routine is skipped and execution continues with the next
        ' statement until On Error GoTo 0 at the end.
        On Error Resume Next

        Dim N As Integer
        Dim C As Integer

        Dim strBookN As String
        Dim strBookC As String

        ' On the first build the InClass2020 table is recreated and entry 0's names are blanked,
        ' so index 0 holds no name.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            InitTbINand2(InClass2020)

            Class_Renamed(0).strName = "" : Class_Renamed(0).strName1 = "" : Class_Renamed(0).strName2 = ""
        End If

        ' Room tables are only recreated when rooms are being generated and none exist yet; with
        ' replaceRoom False, existing rooms are left alone.
        If (replaceRoom = True) And (gintRoom = 0) Then

            ReDim Room(1)
            InitTbClass(Room)
            ReDim InRoom2020(1)
            InitTbINand2(InRoom2020)
            Room(0).strName = "" : Room(0).strName1 = "" : Room(0).strName2 = ""

        End If

        '---------------✳✳-----✳
        'CLASS
        ReDim Preserve Class_Renamed(gintClass)

        InitTbClass(Class_Renamed)

        For N = 1 To iNen

            strBookN = ""

            ' istrN picks the grade part: 1 gives gstrNumNM(N), 2 gives gstrNumGN(N), 3 gives both
            ' in that order, and any other value gives an empty grade part.
            If istrN = 1 Or istrN = 3 Then
                strBookN = strBookN & gstrNumNM(N)
            End If
            If istrN = 2 Or istrN = 3 Then
                strBookN = strBookN & gstrNumGN(N)
            End If

            For C = 1 To iCls

                strBookC = ""

                ' istrC works as bit flags, where 1 adds gstrNumNM, 2 adds gstrNumGN and 4 adds
                ' gstrNumAB, always in that order. For example, istrC = 5 gives gstrNumNM(C) &
                ' gstrNumAB(C), and 0 gives an empty class part.
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumNM(C)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumGN(C)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumAB(C)
                End If

                ' Each class is numbered by the running count, so intNum equals its array index.
                gintClass = gintClass + 1

                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()
                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()

                Class_Renamed(gintClass).intNum = gintClass
                Class_Renamed(gintClass).strName = strBookN & strH & strBookC
                ' strName1 is always the narrowed full name and strName2 the narrowed name without
                ' strH. When Narrowornot is False, strName keeps the width of its parts.
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow)
                Class_Renamed(gintClass).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                ' intRoom points at the room with the same index, which is the room created in
                ' this iteration only when gintRoom equalled gintClass before the call.
                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                'ADD
                If N <= GintNEN_MAX Then
                    ' Grades above GintNEN_MAX all get YearNames(16), so subColCset later gives
                    ' them that entry's year colour.
                    Class_Renamed(gintClass).strZoku1 = YearNames(N)
                Else
                    Class_Renamed(gintClass).strZoku1 = YearNames(16)
                End If

                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""

                Class_Renamed(gintClass).strsCHOOL = SchoolFlag

                ' Clone gives each class its own copy of the default matrix, so editing one class
                ' does not change gintKihon or other classes.
                Class_Renamed(gintClass).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                ' The room gets the same name, year label and school value as the class just
                ' created.
                If replaceRoom = True Then
                    '---------------✳✳-----✳
                    'ROOM
                    gintRoom = gintRoom + 1

                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strBookN & strH & strBookC
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow)
                    Room(gintRoom).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    'ADD
                    If N <= GintNEN_MAX Then
                        Room(gintRoom).strZoku1 = YearNames(N)
                    Else
                        Room(gintRoom).strZoku1 = YearNames(16)
                    End If

                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""
                    Room(gintRoom).strsCHOOL = SchoolFlag


                    Room(gintRoom).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                End If

            Next C
        Next N

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Builds a fixed six grades, three in a junior block and three in a high block, each with iCls
    ''' classes, so 6 × iCls classes are appended; iNen does not set the count. The naming and room
    ''' rules follow subMakeClassRoom, except that grade names and year labels are set per block.
    ''' </summary>
    Public Sub subMakeClassRoomTK(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional ByVal replaceRoom As Boolean = True)

        On Error Resume Next

        Dim N As Integer
        Dim C As Integer

        Dim strBookN As String
        Dim strBookC As String

        ' With no classes yet, InClass2020 starts afresh; existing classes keep their grids.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            InitTbINand2(InClass2020)
        End If

        '------------------✳✳✳✳
        'ROOM

        If (replaceRoom = True) And (gintRoom = 0) Then

            ReDim Room(1)
            InitTbClass(Room)
            ReDim InRoom2020(1)
            InitTbINand2(InRoom2020)

        End If

        '------------------✳✳✳✳
        'CLASS
        ReDim Preserve Class_Renamed(gintClass)

        InitTbClass(Class_Renamed)


        '中学
        For N = 1 To 3

            strBookN = ""
            If istrN = 1 Then
                ' In the junior block istrN 1 and 2 prefix "M" to the grade part, while 3 uses
                ' gstrNumNM(N) without the prefix.
                strBookN = "M" & gstrNumNM(N)
            End If
            If istrN = 2 Then
                strBookN = "M" & gstrNumGN(N)
            End If
            If istrN = 3 Then
                strBookN = gstrNumNM(N)
            End If

            For C = 1 To iCls

                strBookC = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumNM(C)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumGN(C)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumAB(C)
                End If

                gintClass = gintClass + 1
                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()
                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()
                'クラス名

                Class_Renamed(gintClass).intNum = gintClass
                Class_Renamed(gintClass).strName = strBookN & strH & strBookC
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow)
                Class_Renamed(gintClass).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                ' Junior grades 1..3 map to YearNames(7..9); high grades below map to
                ' YearNames(10..12).
                Class_Renamed(gintClass).strZoku1 = YearNames(6 + N)

                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""

                Class_Renamed(gintClass).strsCHOOL = "　中　　　　"

                Class_Renamed(gintClass).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                If replaceRoom = True Then

                    gintRoom = gintRoom + 1

                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strBookN & strH & strBookC
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow)
                    Room(gintRoom).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    Room(gintRoom).strZoku1 = YearNames(6 + N)

                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""

                    Room(gintRoom).strsCHOOL = "　中　　　　"

                    Room(gintRoom).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                End If

            Next C
        Next N

        '高校
        For N = 1 To 3

            strBookN = ""
            ' In the high block istrN 3 behaves like 2, and no "M" prefix is used.
            If istrN = 1 Then
                strBookN = gstrNumNM(N)
            End If
            If istrN = 2 Or istrN = 3 Then
                strBookN = gstrNumGN(N)
            End If

            For C = 1 To iCls

                strBookC = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumNM(C)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumGN(C)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    strBookC = strBookC & gstrNumAB(C)
                End If

                gintClass = gintClass + 1
                ReDim Preserve InClass2020(gintClass)
                InClass2020(gintClass).Initialize()
                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()
                'クラス名
                Class_Renamed(gintClass).intNum = gintClass
                Class_Renamed(gintClass).strName = strBookN & strH & strBookC
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow)
                Class_Renamed(gintClass).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                Class_Renamed(gintClass).intRoom = gintClass
                Class_Renamed(gintClass).intLEN = 1

                Class_Renamed(gintClass).strZoku1 = YearNames(9 + N)

                Class_Renamed(gintClass).strZoku2 = ""
                Class_Renamed(gintClass).strZoku3 = ""

                Class_Renamed(gintClass).strsCHOOL = "　　高　　　"

                Class_Renamed(gintClass).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                If replaceRoom = True Then

                    gintRoom = gintRoom + 1

                    ReDim Preserve Room(gintRoom)
                    Room(gintRoom).Initialize()
                    ReDim Preserve InRoom2020(gintRoom)
                    InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom
                    Room(gintRoom).strName = strBookN & strH & strBookC
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(strBookN & strH & strBookC, VbStrConv.Narrow)
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow)
                    Room(gintRoom).strName2 = StrConv(strBookN & strBookC, VbStrConv.Narrow)

                    Room(gintRoom).intRoom = gintRoom
                    Room(gintRoom).intLEN = 1

                    Room(gintRoom).strZoku1 = YearNames(9 + N)

                    Room(gintRoom).strZoku2 = ""
                    Room(gintRoom).strZoku3 = ""

                    Room(gintRoom).strsCHOOL = "　　高　　　"

                    Room(gintRoom).iOPT.NumberMatrix = CType(gintKihon.NumberMatrix.Clone, Integer(,))

                End If

            Next C
        Next N

        On Error GoTo 0

    End Sub


    ''' <summary>
    ''' When the box has text, the whole string is selected so typing replaces it; an empty box is
    ''' only focused.
    ''' </summary>
    Public Sub Text_Sel(ByRef TextA As REMOVEcrlfTextBox)
        If TextA.Text <> "" Then
            'テキストボックス上の文字列をすべて選択する
            TextA.SelectionStart = 0
            TextA.SelectionLength = Len(TextA.Text)
        End If
        ' Focus is set even when there is no text to select.
        TextA.Focus()
    End Sub

    '#講座 SQ 再設定
    Public Sub sLessonSQSet()
        ' ゼロ
        If gintLesson <= 0 Then Exit Sub

        ' Rewrites intSQ for every occurrence of each lesson 1..gintLesson, numbering from 1.
        ' Timetable slots Sessions(0..LastSessionIndex) come first, reading only CRLT(0); choice
        ' groups Sentaku(0..ChoiceCount) follow, reading CRLT(1..intCRLTMAX). Entries whose intL
        ' lies outside 1..gintLesson keep their old intSQ.
        Dim S, J, LN, SQ As Integer

        ' 講座ごとに授業の順番を振り直す
        For LN = 1 To gintLesson
            ' SQ restarts for each lesson and is not reset between the two loops.
            SQ = 0

            For J = 0 To LastSessionIndex
                If Sessions(J).CRLT(0).intL = LN Then
                    SQ = SQ + 1
                    Sessions(J).CRLT(0).intSQ = SQ
                End If
            Next J

            ' Choice-group occurrences continue the count from the session loop. For example, a
            ' lesson found in Sessions(2), Sessions(5) and Sentaku(0).CRLT(1) gets intSQ 1, 2 and
            ' 3.
            For S = 0 To ChoiceCount
                For J = 1 To Sentaku(S).intCRLTMAX
                    If Sentaku(S).CRLT(J).intL = LN Then
                        SQ = SQ + 1
                        Sentaku(S).CRLT(J).intSQ = SQ
                    End If
                Next J

            Next S

        Next LN

    End Sub

End Module
