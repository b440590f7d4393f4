' Refreshes an open form chosen at run time: FrmTHREAD receives a form as a plain Object, does
' nothing unless it is Visible, then matches its Name against a fixed list and calls that form's
' own redraw or reload members by late binding. Option Strict Off is what lets these calls on
' Object compile. Some branches rebuild grids or layout first, so the paint that follows draws
' current data. A name not on the list is ignored.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    Public Sub FrmTHREAD(ByRef aobj As Object)
        ' Hidden forms are skipped entirely. Because binding is late, a listed form lacking the
        ' called member fails only when this line's branch runs.
        If aobj.Visible = True Then
            If "frmJyugyo" = aobj.Name Then
                ' The grid is rebuilt before painting, and the True argument is passed through to
                ' the form's paint routine.
                Call aobj.grdJyu_ALL() : aobj.frmJyugyo_Paint(aobj, True) 'jIDXとjIDX_BLANKの復刻
            ElseIf "frmTsuika" = aobj.Name Then
                Call aobj.frmTsuika_Paint()
            ElseIf "frmSJyugyo" = aobj.Name Then
                ' Three steps run in this order, with the paint last so it draws the refreshed
                ' grid.
                Call aobj.SentakuCHG2() : Call aobj.grdSJyu_ALL() : aobj.frmSJyugyo_Paint(aobj) 'jIDXの復刻
            ElseIf aobj.Name = "frmClassA" Then
                aobj.frmClassA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJA" Then
                aobj.frmClassJA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJSA" Then
                aobj.frmClassJSA_Paint(aobj)
            ElseIf aobj.Name = "frmClassS" Then
                aobj.frmClassS_Paint(aobj)
            ElseIf aobj.Name = "frmClassT" Then
                aobj.frmClassT_Paint(aobj)
            ElseIf aobj.Name = "frmClassJS" Then
                aobj.frmClassJS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomS" Then
                aobj.frmRoomS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomA" Then
                aobj.frmRoomA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJA" Then
                aobj.frmRoomJA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJS" Then
                aobj.frmRoomJS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonA" Then
                aobj.frmLessonA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJA" Then
                aobj.frmLessonJA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonS" Then
                aobj.frmLessonS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJS" Then
                aobj.frmLessonJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachS" Then
                aobj.frmTeachS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJS" Then
                aobj.frmTeachJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachA" Then
                aobj.frmTeachA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachKA" Then
                aobj.frmTeachKA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJA" Then
                aobj.frmTeachJA_Paint(aobj)
            ElseIf aobj.Name = "frmNOKORI" Then
                ' This form has no paint call here; its double-click handler is invoked directly
                ' with an empty EventArgs.
                aobj.frmNOKORI_DoubleClick(aobj, New EventArgs())
            ElseIf aobj.Name = "frmTenall2" Then
                ' The three frmTen forms share one sequence: order setup, then relayout, then
                ' paint.
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenall2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav2" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav3" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav3_Paint(aobj)
            ElseIf aobj.Name = "frmTeianV" Then
                aobj.frmTeianV_Paint(aobj)
            ElseIf aobj.Name = "frmTestV" Then
                aobj.frmTestV_Paint(aobj)
            ElseIf aobj.Name = "frmSentakuA" Then
                aobj.frmSentakuA_Paint(aobj)
            ElseIf aobj.Name = "frmOption" Then
                ' Picture2 is recomputed and redrawn only while shown, but Redesign runs in every
                ' case.
                If aobj.Picture2.Visible = True Then
                    Call aobj.LessonCHG() : Call aobj.Picture2_Paint(aobj.Picture2)
                End If : Call aobj.Redesign()
            ElseIf aobj.Name = "FrmAssistAI" Then
                aobj.FrmAssistAI_Paint(aobj)
            ElseIf aobj.Name = "frmJyuSpecial" Then
                ' This form is refreshed by reloading its grid data rather than by painting.
                aobj.DGVLoad()
            ElseIf aobj.Name = "FrmSJyuAdd" Then
                aobj.FrmSJyuAdd_Paint(aobj)
            End If
        End If
    End Sub


End Module
