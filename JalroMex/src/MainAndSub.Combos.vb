' Module helpers that drive the MDI child windows and fill combo boxes from the shared Define
' tables. The first two methods walk MdiParentForm.Instance.MdiChildren and act on every child
' except the form passed in, each guarded by its own module flag against re-entry. sfrmPaintCRLT
' repaints only the child forms whose shown class, room, lesson or teacher number matches the
' first entry of a timetable record. The combo fillers clear and refill a box with a blank entry
' at index 0, keeping it disabled while they work and restoring its prior Enabled state. The last
' two helpers pad a string to a fixed width and build a class's joined list of teacher names.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MainAndSub
    ''' <summary>
    ''' Module-level and shared by every call to sfrmPaintALLnMe; it is True only while that
    ''' method's loop is running.
    ''' </summary>
    Dim PaintALLnMeFLG As Boolean
    ''' <summary>
    ''' Module-level and shared by every call to sfrmEnableALLnMe; it is True from before its loop
    ''' until after Meform is brought to the front.
    ''' </summary>
    Dim EnableALLnMeFLG As Boolean
    ''' <summary>
    ''' Calls FrmTHREAD on every live MDI child whose Name differs from Meform's, then raises Meform
    ''' unless nobring is True.
    ''' </summary>
    Sub sfrmPaintALLnMe(ByRef Meform As Form, Optional ByVal nobring As Boolean = False)
        Dim mdform As Object
        ' PaintALLnMeFLG blocks re-entry while the loop runs, so a repaint that calls back here
        ' returns at once instead of recursing.
        If PaintALLnMeFLG = True Then Exit Sub
        ' This turns off any active error handler in this procedure, so an error raised by
        ' FrmTHREAD reaches the caller.
        On Error GoTo 0
        PaintALLnMeFLG = True
        For Each mdform In MdiParentForm.Instance.MdiChildren
            ' Children are matched by Name, not by reference, so any other child sharing Meform's
            ' Name is skipped as well.
            If mdform.Name <> Meform.Name Then
                If mdform.IsDisposed = False Then Call FrmTHREAD(mdform)
            End If
        Next
        PaintALLnMeFLG = False
        ' Meform is raised only after the flag is cleared.
        If nobring = False Then Call Meform.BringToFront()
    End Sub
    ''' <summary>
    ''' Sets Enabled on every MDI child except those named like Meform, which keeps its own state.
    ''' </summary>
    Sub sfrmEnableALLnMe(ByRef Meform As Form, ByRef BTorF As Boolean)
        Dim mdform As Object
        ' EnableALLnMeFLG blocks re-entry while the children are being enabled or disabled. BTorF
        ' is only read.
        If EnableALLnMeFLG = True Then Exit Sub
        EnableALLnMeFLG = True
        For Each mdform In MdiParentForm.Instance.MdiChildren
            If mdform.Name <> Meform.Name Then
                mdform.Enabled = BTorF
            End If
        Next
        ' Meform is raised while the flag is still set, so any call back here during BringToFront
        ' returns at once.
        Call Meform.BringToFront()
        EnableALLnMeFLG = False
    End Sub
    ''' <summary>
    ''' Repaints the open views that show the entity in the record's first entry, CRLT(0), but only
    ''' when at least one slot from 1 to numMAX has both intDnum and intHnum above zero. For
    ''' example, with numMAX 3, intDnum {0,2,1} and intHnum {5,0,4}, only slot 3 qualifies, so the
    ''' repaint goes ahead.
    ''' </summary>
    Sub sfrmPaintCRLT(ByRef jyuCRLT As Define.TblAllJYUGYO)
        Dim mform As Object
        Dim i As Integer
        Dim o As Integer
        ' A zero or negative count means there are no slots to check.
        If jyuCRLT.numMAX <= 0 Then Exit Sub
        o = 0
        For i = 1 To jyuCRLT.numMAX
            If jyuCRLT.intDnum(i) > 0 And jyuCRLT.intHnum(i) > 0 Then
                o = 1
                Exit For
            End If
        Next
        ' Forms are dispatched by Name. Single-entity views repaint only when the number in their
        ' label matches CRLT(0), while frmClassJA and frmTeachJA always repaint.
        If o = 1 Then
            For Each mform In MdiParentForm.Instance.MdiChildren
                If mform.Name = "frmClassS" Then
                    ' Val reads the leading number of the label, so "12" matches an intC of 12;
                    ' text with no leading number gives 0.
                    If Val(mform.lblClass.Text) = jyuCRLT.CRLT(0).intC Then
                        Call mform.frmClassS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmClassJS" Then
                    If Val(mform.lblClass.Text) = jyuCRLT.CRLT(0).intC Then
                        Call mform.frmClassJS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmClassJA" Then
                    Call mform.frmClassJA_Paint(mform)
                ElseIf mform.Name = "frmRoomS" Then
                    If Val(mform.lblRoom.Text) = jyuCRLT.CRLT(0).intR Then
                        Call mform.frmRoomS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmLessonS" Then
                    If Val(mform.lblLesson.Text) = jyuCRLT.CRLT(0).intL Then
                        Call mform.frmLessonS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmTeachS" Then
                    If Val(mform.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then
                        Call mform.frmTeachS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmTeachJS" Then
                    If Val(mform.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then
                        Call mform.frmTeachJS_Paint(mform)
                    End If
                ElseIf mform.Name = "frmTeachJA" Then
                    Call mform.frmTeachJA_Paint(mform)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills comb1 with the distinct trimmed strZoku2 values of teachers 1 to gintTeach, in
    ''' first-seen order after the blank entry. Teacher 1 is always added, even when blank; later
    ''' blanks and repeats are dropped. For example, the values "A", "B", "A", "" give items "",
    ''' "A", "B", with fin ending at 2.
    ''' </summary>
    Sub sComb1Set(ByRef comb1 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim Forms As Form
        Dim Fbn As Control
        Dim i As Integer
        Dim fin As Integer
        Dim kk As Integer
        Dim enbFlag As Boolean
        Forms = comb1.FindForm()
        enbFlag = comb1.Enabled
        ' The box stays disabled while its items are rebuilt.
        If enbFlag = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        fin = 0
        ' With no teachers the list holds only the blank entry, and the tooltip and selection are
        ' left unchanged. Enabled is restored before the early exit too.
        If Not Define.gintTeach > 0 Then comb1.Enabled = enbFlag : Exit Sub
        For kk = 1 To Define.gintTeach
            If kk = 1 Then
                comb1.Items.Insert(1, Trim(Define.Teach(kk).strZoku2))
                fin = 1
            Else
                If Trim(Define.Teach(kk).strZoku2) <> "" Then
                    ' A linear scan over the entries added so far; when nothing matches, the loop
                    ' ends with i = fin + 1, which is what the test below relies on.
                    For i = 1 To fin
                        If Trim(Define.Teach(kk).strZoku2) = comb1.Items(i).ToString Then
                            Exit For
                        End If
                    Next
                    If i > fin Then
                        fin = fin + 1
                        comb1.Items.Insert(fin, Trim(Define.Teach(kk).strZoku2))
                    End If
                End If
            End If
        Next
        ' Only the form's top-level Controls are searched for a control named ToolTip1. fin = 1
        ' means teacher 1 gave the only entry, and the first message is set; otherwise the second
        ' one is.
        For Each Fbn In Forms.Controls
            If Fbn.Name = "ToolTip1" Then
                If fin = 1 Then
                    Fbn.Text = "科コメントの登録がありませんでした"
                Else
                    Fbn.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next
        ' The last distinct value added is selected.
        comb1.SelectedIndex = fin
        ' A box that was disabled on entry stays disabled; one that was enabled is enabled again.
        If enbFlag = True Then
            comb1.Enabled = enbFlag
        End If
    End Sub
    ''' <summary>
    ''' Works like sComb1Set, but over lessons 1 to gintLesson and their strZoku2 values, and it
    ''' sets the same ToolTip1 messages.
    ''' </summary>
    Sub sComb1LSNSet(ByRef comb1 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim Forms As Form
        Dim Fbn As Control
        Dim i As Integer
        Dim fin As Integer
        Dim kk As Integer
        Dim enbFlag As Boolean
        Forms = comb1.FindForm()
        enbFlag = comb1.Enabled
        If enbFlag = True Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        fin = 0
        ' With no lessons, only the blank entry remains and the rest of the method is skipped.
        If Not Define.gintLesson > 0 Then comb1.Enabled = enbFlag : Exit Sub
        For kk = 1 To Define.gintLesson
            If kk = 1 Then
                comb1.Items.Insert(1, Trim(Define.Lesson(kk).strZoku2))
                fin = 1
            Else
                If Trim(Define.Lesson(kk).strZoku2) <> "" Then
                    For i = 1 To fin
                        If Trim(Define.Lesson(kk).strZoku2) = comb1.Items(i).ToString Then
                            Exit For
                        End If
                    Next
                    If i > fin Then
                        fin = fin + 1
                        comb1.Items.Insert(fin, Trim(Define.Lesson(kk).strZoku2))
                    End If
                End If
            End If
        Next
        For Each Fbn In Forms.Controls
            If Fbn.Name = "ToolTip1" Then
                If fin = 1 Then
                    Fbn.Text = "科コメントの登録がありませんでした"
                Else
                    Fbn.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next
        comb1.SelectedIndex = fin
        If enbFlag = True Then
            comb1.Enabled = enbFlag
        End If
    End Sub
    ''' <summary>
    ''' Lists teacher (type 0), class (type 1) or room (type 2) names with no blank entry, so index
    ''' 0 is record 1; any other type leaves the box empty. indexofitem is applied only below the
    ''' item count, so with 5 rooms an index of 5 leaves nothing selected after the Clear.
    ''' </summary>
    Sub SCombSetTCR(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal type As Integer, ByVal indexofitem As Integer)
        Dim i As Integer
        comb2.Items.Clear()
        Select Case type
            Case 0
                For i = 1 To Define.gintTeach
                    comb2.Items.Add(Define.Teach(i).strName)
                Next i
            Case 1
                For i = 1 To Define.gintClass
                    comb2.Items.Add(Define.Class_Renamed(i).strName)
                Next
            Case 2
                For i = 1 To Define.gintRoom
                    comb2.Items.Add(Define.Room(i).strName)
                Next
        End Select
        If Not comb2.Items.Count <= indexofitem Then
            comb2.SelectedIndex = indexofitem
        End If
    End Sub
    ''' <summary>
    ''' Adds each non-empty gstrDay entry in array order. strA is selected only when it exactly
    ''' equals an added item; otherwise nothing is selected after the Clear.
    ''' </summary>
    Sub SCombSetDays(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal strA As String)
        comb2.Items.Clear()
        For Each str As String In Define.gstrDay
            If str IsNot Nothing AndAlso str <> "" Then
                comb2.Items.Add(str)
            End If
        Next
        If Not (strA Is Nothing) AndAlso comb2.Items.Contains(strA) Then
            comb2.SelectedItem = strA
        End If
    End Sub
    ''' <summary>
    ''' Puts the blank entry and nineteen fixed labels at fixed indices 0 to 19; the list is not
    ''' sorted. kkj starts at 1, and each If moves it to the index of the label that strA equals, so
    ''' unlisted text falls back to index 1.
    ''' </summary>
    Sub sComb2Set(ByRef comb2 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim enbFlag As Boolean
        Dim kkj As Integer
        enbFlag = comb2.Enabled
        If enbFlag = True Then comb2.Enabled = False
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        kkj = 1
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then kkj = 1
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then kkj = 2
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then kkj = 3
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then kkj = 4
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then kkj = 5
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then kkj = 6
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then kkj = 7
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then kkj = 8
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then kkj = 9
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then kkj = 10
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then kkj = 11
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then kkj = 12
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then kkj = 13
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then kkj = 14
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then kkj = 15
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then kkj = 16
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then kkj = 17
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then kkj = 18
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then kkj = 19
        ' With Option Strict Off, "" also compares equal to Nothing here, so both become "" and
        ' later select the blank entry at index 0.
        If strA = Nothing Then strA = ""
        Try
            'コード設定
            If comb2.Items.Count > 0 AndAlso comb2.Items.IndexOf(strA) >= 0 Then
                comb2.SelectedIndex = comb2.Items.IndexOf(strA)
            Else
                comb2.SelectedIndex = kkj
            End If
        Catch ex As Exception
            ' The same index is tried once more if the first assignment throws; a second failure
            ' is swallowed and the selection is left as it was.
            Try
                comb2.SelectedIndex = kkj
            Catch ex2 As Exception
            End Try
        End Try
        If enbFlag = True Then
            comb2.Enabled = enbFlag
        End If
    End Sub
    ''' <summary>
    ''' Fills a DataGridView combo column with the blank entry and the same nineteen labels at the
    ''' same indices as the ComboBox overload. Here kkj starts at 16 rather than 1.
    ''' </summary>
    Sub sComb2Set(ByRef comb2 As Windows.Forms.DataGridViewComboBoxColumn, ByVal strA As String)
        Dim kkj As Integer
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        kkj = 16
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then kkj = 1
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then kkj = 2
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then kkj = 3
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then kkj = 4
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then kkj = 5
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then kkj = 6
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then kkj = 7
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then kkj = 8
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then kkj = 9
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then kkj = 10
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then kkj = 11
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then kkj = 12
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then kkj = 13
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then kkj = 14
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then kkj = 15
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then kkj = 16
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then kkj = 17
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then kkj = 18
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then kkj = 19
        If strA <> "" And kkj = 0 Then kkj = 16
    End Sub
    ''' <summary>
    ''' Works like sComb1Set, but reads the teachers' strZoku4 values and sets different ToolTip1
    ''' messages.
    ''' </summary>
    Sub sComb3Set(ByRef comb3 As System.Windows.Forms.ComboBox, ByVal strA As String)
        Dim Forms As Form
        Dim Fbn As Control
        Dim i As Integer
        Dim fin As Integer
        Dim kk As Integer
        Dim enbFlag As Boolean
        Forms = comb3.FindForm()
        enbFlag = comb3.Enabled
        If enbFlag = True Then comb3.Enabled = False
        comb3.Items.Clear()
        comb3.Items.Insert(0, "")
        fin = 0
        If Not Define.gintTeach > 0 Then comb3.Enabled = enbFlag : Exit Sub
        For kk = 1 To Define.gintTeach
            If kk = 1 Then
                comb3.Items.Insert(1, Trim(Define.Teach(kk).strZoku4))
                fin = 1
            Else
                If Trim(Define.Teach(kk).strZoku4) <> "" Then
                    For i = 1 To fin
                        ' With Option Strict Off, the Object item is compared with the string at
                        ' run time; every item here is a string, so this acts as a string
                        ' comparison.
                        If Trim(Define.Teach(kk).strZoku4) = comb3.Items(i) Then
                            Exit For
                        End If
                    Next
                    If i > fin Then
                        fin = fin + 1
                        comb3.Items.Insert(fin, Trim(Define.Teach(kk).strZoku4))
                    End If
                End If
            End If
        Next
        For Each Fbn In Forms.Controls
            If Fbn.Name = "ToolTip1" Then
                If fin = 1 Then
                    Fbn.Text = "校務の登録がありませんでした"
                Else
                    Fbn.Text = "登録されている校務にチェックをつけます"
                End If
            End If
        Next
        comb3.SelectedIndex = fin
        If enbFlag = True Then comb3.Enabled = enbFlag
    End Sub
    ''' <summary>
    ''' Appends a run of full-width spaces, keeps the leftmost iNN characters and converts the
    ''' result to wide characters. For example, "ab" with iNN 4 becomes "ａｂ" followed by two
    ''' full-width spaces; longer input is cut to iNN characters.
    ''' </summary>
    Function fSTRNW(ByVal strAA As String, ByVal iNN As Integer) As String
        Dim strBB As String
        strBB = strAA & "　　　　　　　　　　　　　　　　　　　　　"
        strBB = VB.Left(strBB, iNN)
        fSTRNW = VB.StrConv(strBB, VbStrConv.Wide)
    End Function
    ''' <summary>
    ''' Rebuilds class CC's strZoku3 as the trimmed names of every teacher whose intRoom equals CC,
    ''' in teacher order and joined with "、". Names "X" and "Y" give "X、Y", and no match leaves it
    ''' empty. Clearing it first keeps repeated calls from piling up names.
    ''' </summary>
    Sub sTanninSet(ByRef CC As Integer)
        Dim i As Integer
        Define.Class_Renamed(CC).strZoku3 = ""
        For i = 1 To Define.gintTeach
            If Define.Teach(i).intRoom = CC Then
                ' The first name is stored without a separator. A name that trims to empty leaves
                ' strZoku3 blank, so the next name is also stored without one.
                If Trim(Define.Class_Renamed(CC).strZoku3) = "" Then
                    Define.Class_Renamed(CC).strZoku3 = Trim(Define.Teach(i).strName)
                Else
                    Define.Class_Renamed(CC).strZoku3 = Trim(Define.Class_Renamed(CC).strZoku3) & "、" & Trim(Define.Teach(i).strName)
                End If
            End If
        Next
    End Sub
End Module
