' Opens the PDF guide, enables, disables or closes the child forms of MdiParentForm.Instance, and
' sets the main menu from Define.gintModeFLG and the ItteModosi flags. Each closing routine sets
' the shared ForceCloseAll flag to True before its Close calls and back to False afterwards, so
' code that runs while forms close can tell a bulk close from a single one. Several closing
' functions return Application.OpenForms.Count minus one. The two fstriNMComp overloads encode a
' day-by-hour integer table as text, and fstriNMExpand reads that text back into a Define.tbl1416.
Partial Module MainAndSub

    ''' <summary>
    ''' Reuses an already open viewer window when it can, otherwise opens the PDF through its file
    ''' association, and remembers the viewer's process name for the next call.
    ''' </summary>
    Public Sub subHELPOpen(ByVal iD As String)
        Try

            If Not IO.File.Exists(Define.gstrAplPath & "\詳細ガイド.pdf") Then
                MsgBox("ヘルプ用のファイルが見つかりません。再インストールにより復旧してください。")
                Return
            End If

            ' The name is empty until a viewer has once been started and its name saved, so the
            ' first call skips the search. Activating the matching window and returning keeps a
            ' second copy of the guide from opening.
            If Define.GstrNameOfHelpP <> "" Then
                Dim prcs = Process.GetProcessesByName(Define.GstrNameOfHelpP)
                For i As Integer = 0 To prcs.Length - 1
                    If prcs(i).MainWindowTitle.Contains("詳細ガイド.pdf") Then
                        AppActivate(prcs(i).Id)
                        Return
                    End If
                Next
            End If

            ' The start path is a document, not a program, so the system picks the viewer that
            ' opens it.
            Define.PRCHelp = New Process
            Define.PINFHelp = New ProcessStartInfo(Define.gstrAplPath & "\詳細ガイド.pdf")
            Define.PINFHelp.WindowStyle = ProcessWindowStyle.Normal
            Define.PRCHelp.StartInfo = Define.PINFHelp
            Define.PRCHelp.Start()

            ' Reading ProcessName throws when no new process is attached, for example when an
            ' already running viewer takes the file. The inner Try keeps that from showing the
            ' general error message.
            Try
                Define.GstrNameOfHelpP = Define.PRCHelp.ProcessName
                ' SaveSetting stores the name in the per-user Visual Basic settings, so the search
                ' works in later sessions too.
                SaveSetting("jalroMexT", "USER", "NameOfHelp", Define.GstrNameOfHelpP)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            Define.PRCHelp = Nothing
            MsgBox("ヘルプを開けませんでした。実行中にエラーが発生しました。")
            Exit Sub
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets Enabled to inST on every MDI child that is not disposed, except the one named
    ''' "mdi2020". The result counts every open form, including forms outside the MDI, minus one.
    ''' </summary>
    Public Function subEnabledAll(ByRef inST As Boolean) As Integer
        Dim l As Form
        For Each l In MdiParentForm.Instance.MdiChildren
            Select Case l.Name
                Case "mdi2020"
                Case Else
                    If l.IsDisposed = False Then
                        l.Enabled = inST
                    End If
            End Select
        Next

        subEnabledAll = Application.OpenForms.Count - 1

    End Function

    ''' <summary>
    ''' Closes every visible open form except the MDI parent. Closing a form changes
    ''' Application.OpenForms, so the scan restarts from the top after each Close. The loop ends
    ''' only when no visible non-parent form remains. Hidden forms stay open and count toward the
    ''' returned value.
    ''' </summary>
    Public Function subUNLoadAll() As Integer

        ForceCloseAll = True

        ' The children are disabled first so the user cannot work in them while the closing
        ' cascade runs.
        Array.ForEach(MdiParentForm.Instance.MdiChildren,
            Sub(Aform As Form) Aform.Enabled = False)

Ra:
        For Each l As Form In Application.OpenForms
            If MdiParentForm.Instance IsNot l Then
                If l.Visible Then
                    ' Mono ignores Close on a disabled form, which would restart this scan forever.
                    l.Enabled = True
                    l.Close()
                    ' DoEvents lets the close messages run before the collection is scanned again.
                    Application.DoEvents()
                    GoTo Ra
                End If
            End If
        Next l
        ForceCloseAll = False

        subUNLoadAll = Application.OpenForms.Count - 1
    End Function
    'ワークシート以外を閉じる
    Public Function subUNLoadAllWithOutAI() As Integer
        ' Lambdas do not take this handler. An exception thrown by a Close leaves Array.ForEach at
        ' once and execution resumes at the next statement, so ForceCloseAll is still reset but
        ' later children stay open.
        On Error Resume Next

        ForceCloseAll = True
        ' MdiChildren returns a new array, so closing forms during this loop does not disturb the
        ' iteration.
        Array.ForEach(MdiParentForm.Instance.MdiChildren,
     Sub(aobj As Form)
         If "mdi2020" <> aobj.Name Then

             ' When gintSINTYOK is 1, frmTenall2 is kept open and restored to its normal size
             ' instead of being closed.
             If Not (Define.gintSINTYOK = 1 And aobj.Name = "frmTenall2") Then
                 aobj.Close()
             Else
                 aobj.WindowState = FormWindowState.Normal
             End If
         End If
     End Sub)
        ForceCloseAll = False


        subUNLoadAllWithOutAI = Application.OpenForms.Count - 1


    End Function

    ''' <summary>
    ''' Of the MDI children, only the one that is PrnSetT.Instance is closed, and only if it is not
    ''' already disposed. A garbage collection is then forced.
    ''' </summary>
    Public Sub subUNLoadSetteiTOnly()
        On Error Resume Next
        ForceCloseAll = True
        Array.ForEach(MdiParentForm.Instance.MdiChildren,
            Sub(aobj As Form)
                If Not (MdiParentForm.Instance Is aobj) And PrnSetT.Instance Is aobj Then
                    If aobj.IsDisposed = False Then aobj.Close()
                End If
            End Sub)

        ForceCloseAll = False
        Call System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Closes every MDI child except "mdi2020", "ItteModosi" and the form whose Name equals strMe,
    ''' so a caller can pass its own name and stay open.
    ''' </summary>
    Public Function subUNLoadWithoutME(ByVal strMe As String) As Integer
        On Error Resume Next

        ForceCloseAll = True
        Array.ForEach(MdiParentForm.Instance.MdiChildren,
        Sub(aobj As Form)
            If aobj.Name <> "mdi2020" AndAlso aobj.Name <> "ItteModosi" AndAlso aobj.Name <> strMe Then aobj.Close()
        End Sub)

        ForceCloseAll = False
        Call System.GC.Collect()
        subUNLoadWithoutME = Application.OpenForms.Count - 1

    End Function

    ''' <summary>
    ''' LOAD_CTRL_FLOG runs before On Error Resume Next, so its exceptions still reach the caller.
    ''' After that, a failing menu assignment is skipped and the rest still run.
    ''' </summary>
    Public Sub subMenuSET()

        Call LOAD_CTRL_FLOG()
        On Error Resume Next


        ' Only modes 0 to 3 are handled. Any other value leaves every menu item as it was.
        Select Case Define.gintModeFLG
            Case 0   'モード不明・・・ワーク全閉じ・ブック全閉じ

                ' Mode 0 leaves only File, New, Open and End usable.
                MdiParentForm.Instance.menuFile.Enabled = True
                MdiParentForm.Instance.menuShinki.Enabled = True
                MdiParentForm.Instance.menuOpen.Enabled = True
                MdiParentForm.Instance.menuSave.Enabled = False
                MdiParentForm.Instance.menuSaveAs.Enabled = False
                MdiParentForm.Instance.menuSaveAuto.Enabled = False
                MdiParentForm.Instance.menuInsatuS.Enabled = False
                MdiParentForm.Instance.menuTools.Enabled = False
                MdiParentForm.Instance.menuTEXTS.Enabled = False
                MdiParentForm.Instance.menuhtmlS.Enabled = False
                MdiParentForm.Instance.menuEnd.Enabled = True
                MdiParentForm.Instance.menuItte.Enabled = False
                MdiParentForm.Instance.menuSettei.Enabled = False

                MdiParentForm.Instance.menuITIRAN0.Enabled = False
                MdiParentForm.Instance.window.Enabled = False
                MdiParentForm.Instance.menuMake.Enabled = False

            'MDI禁止モード　＝　データがForm上に無い状態　PrnSetＴは除外
            Case 1

                ' Mode 1 differs from mode 0 only in that File is disabled and Window is enabled.
                MdiParentForm.Instance.menuFile.Enabled = False
                MdiParentForm.Instance.menuShinki.Enabled = True
                MdiParentForm.Instance.menuOpen.Enabled = True
                MdiParentForm.Instance.menuSave.Enabled = False
                MdiParentForm.Instance.menuSaveAs.Enabled = False
                MdiParentForm.Instance.menuSaveAuto.Enabled = False
                MdiParentForm.Instance.menuTools.Enabled = False
                MdiParentForm.Instance.menuInsatuS.Enabled = False
                MdiParentForm.Instance.menuTEXTS.Enabled = False
                MdiParentForm.Instance.menuhtmlS.Enabled = False
                MdiParentForm.Instance.menuEnd.Enabled = True

                MdiParentForm.Instance.menuSettei.Enabled = False
                MdiParentForm.Instance.menuITIRAN0.Enabled = False
                MdiParentForm.Instance.window.Enabled = True
                MdiParentForm.Instance.menuItte.Enabled = False
                MdiParentForm.Instance.menuMake.Enabled = False


            Case 2    '新規データ作成中・・・処理モード　新規
                MdiParentForm.Instance.menuFile.Enabled = True
                MdiParentForm.Instance.menuShinki.Enabled = True
                MdiParentForm.Instance.menuOpen.Enabled = True
                MdiParentForm.Instance.menuSave.Enabled = True
                MdiParentForm.Instance.menuSaveAs.Enabled = True
                MdiParentForm.Instance.menuSaveAuto.Enabled = True
                MdiParentForm.Instance.menuInsatuS.Enabled = True
                MdiParentForm.Instance.menuTEXTS.Enabled = True
                MdiParentForm.Instance.menuTools.Enabled = True
                MdiParentForm.Instance.menuhtmlS.Enabled = True
                MdiParentForm.Instance.menuEnd.Enabled = True
                MdiParentForm.Instance.menuItte.Enabled = True
                ' Only mode 2 touches the undo sub-items. Flag 0 turns undo off and checks "Not".
                ' Flag 2 checks "Little". Any other value clears both checks. Undo and clear are
                ' enabled only while ItteCount is above zero.
                If ItteModosi.gintItteFLG = 0 Then
                    MdiParentForm.Instance.menuItteModosi.Enabled = False
                    MdiParentForm.Instance.menuIttecls.Enabled = False
                    MdiParentForm.Instance.menuItteLittle.Checked = False
                    MdiParentForm.Instance.menuItteNot.Checked = True
                ElseIf ItteModosi.gintItteFLG = 2 Then
                    MdiParentForm.Instance.menuItteLittle.Checked = True
                    MdiParentForm.Instance.menuItteNot.Checked = False
                    If ItteModosi.ItteCount > 0 Then
                        MdiParentForm.Instance.menuItteModosi.Enabled = True
                        MdiParentForm.Instance.menuIttecls.Enabled = True
                    Else
                        MdiParentForm.Instance.menuItteModosi.Enabled = False
                        MdiParentForm.Instance.menuIttecls.Enabled = False
                    End If
                Else
                    MdiParentForm.Instance.menuItteLittle.Checked = False
                    MdiParentForm.Instance.menuItteNot.Checked = False
                    If ItteModosi.ItteCount > 0 Then
                        MdiParentForm.Instance.menuItteModosi.Enabled = True
                        MdiParentForm.Instance.menuIttecls.Enabled = True
                    Else
                        MdiParentForm.Instance.menuItteModosi.Enabled = False
                        MdiParentForm.Instance.menuIttecls.Enabled = False
                    End If
                End If

                ' View 0 clears both checks, 1 checks menuItteView and 2 checks menuItteViewAll.
                ' Any other value leaves the checks unchanged.
                If ItteModosi.gintItteView = 0 Then
                    MdiParentForm.Instance.menuItteView.Checked = False
                    MdiParentForm.Instance.menuItteViewAll.Checked = False
                ElseIf ItteModosi.gintItteView = 1 Then
                    MdiParentForm.Instance.menuItteView.Checked = True
                    MdiParentForm.Instance.menuItteViewAll.Checked = False
                ElseIf ItteModosi.gintItteView = 2 Then
                    MdiParentForm.Instance.menuItteView.Checked = False
                    MdiParentForm.Instance.menuItteViewAll.Checked = True
                End If
                MdiParentForm.Instance.menuSettei.Enabled = True  '管理者メニュー
                MdiParentForm.Instance.menuITIRAN0.Enabled = True  '一覧
                MdiParentForm.Instance.window.Enabled = True
                MdiParentForm.Instance.menuMake.Enabled = True

            Case 3     '編集中　・・・処理モード　編集中
                ' Mode 3 keeps the save, print and export items but disables Tools, the admin
                ' menu, the list, undo, Window and Make.
                MdiParentForm.Instance.menuFile.Enabled = False
                MdiParentForm.Instance.menuShinki.Enabled = True
                MdiParentForm.Instance.menuOpen.Enabled = True
                MdiParentForm.Instance.menuSave.Enabled = True
                MdiParentForm.Instance.menuSaveAs.Enabled = True
                MdiParentForm.Instance.menuSaveAuto.Enabled = True
                MdiParentForm.Instance.menuInsatuS.Enabled = True
                MdiParentForm.Instance.menuTools.Enabled = False
                MdiParentForm.Instance.menuTEXTS.Enabled = True
                MdiParentForm.Instance.menuhtmlS.Enabled = True
                MdiParentForm.Instance.menuEnd.Enabled = True

                MdiParentForm.Instance.menuSettei.Enabled = False '管理者メニュー
                MdiParentForm.Instance.menuITIRAN0.Enabled = False  '一覧
                MdiParentForm.Instance.menuItte.Enabled = False
                MdiParentForm.Instance.window.Enabled = False
                MdiParentForm.Instance.menuMake.Enabled = False

        End Select

    End Sub
    ''' <summary>
    ''' Writes rows 0 to gintDay, each holding columns 0 to gintHour as two-digit fields and ending
    ''' in "-". It then adds "CJ" and columns 0 to 16 of row 0. Row 0 must therefore have at least
    ''' 17 columns. For example, with gintDay = 1, gintHour = 1 and rows (3,12) and (0,7), the
    ''' result starts "0312-0007-CJ0312".
    ''' </summary>
    Public Function fstriNMComp(ByRef InTBL As Define.tbl1416) As String
        Dim i As Integer
        Dim j As Integer
        fstriNMComp = ""
        For j = 0 To Define.gintDay
            For i = 0 To Define.gintHour
                ' "{0:00}" pads but never cuts, so only values from 0 to 99 keep the fixed
                ' two-character width that fstriNMExpand depends on. 100 gives "100" and -1 gives
                ' "-01".
                fstriNMComp = fstriNMComp & String.Format("{0:00}", InTBL.iNM(j, i))
            Next i
            fstriNMComp = fstriNMComp & "-"
        Next j

        fstriNMComp = fstriNMComp & "CJ"
        For i = 0 To 16
            fstriNMComp = fstriNMComp & String.Format("{0:00}", InTBL.iNM(0, i))
        Next
    End Function
    ''' <summary>
    ''' Same encoding as the Define.tbl1416 overload, but for a plain two-dimensional array.
    ''' </summary>
    Public Function fstriNMComp(ByRef InTBL(,) As Integer) As String
        Dim i As Integer
        Dim j As Integer
        fstriNMComp = ""
        For j = 0 To Define.gintDay
            For i = 0 To Define.gintHour
                fstriNMComp = fstriNMComp & String.Format("{0:00}", InTBL(j, i))
            Next i
            fstriNMComp = fstriNMComp & "-"
        Next j

        fstriNMComp = fstriNMComp & "CJ"
        For i = 0 To 16
            fstriNMComp = fstriNMComp & String.Format("{0:00}", InTBL(0, i))
        Next
    End Function

    ''' <summary>
    ''' Reads the fields from fixed positions rather than splitting on "-". Mid is 1-based, and Mid
    ''' past the end of the string gives "". Val of "" or of non-numeric text gives 0, so a short
    ''' string leaves zeros. An exception, such as an index beyond the table bounds, is swallowed
    ''' and the table filled up to that point is returned.
    ''' </summary>
    Public Function fstriNMExpand(ByVal inST As String) As Define.tbl1416
        Dim i As Integer
        Dim j As Integer
        fstriNMExpand = New Define.tbl1416(True)

        Try
            Dim j1 As Integer = 1
            Dim s1 As String
            For j = 0 To Define.gintDay
                For i = 0 To Define.gintHour
                    ' Tracing "0312-0007-": row 0 reads positions 1 and 3, giving 3 and 12. j1
                    ' becomes 5 and then 6, so row 1 reads positions 6 and 8.
                    fstriNMExpand.iNM(j, i) = CInt(Val(Mid(inST, j1, 2)))
                    j1 = j1 + 2
                Next i
                ' Steps over the "-" that ends each row.
                j1 = j1 + 1
            Next j
            ' 36 characters are "CJ" plus 17 two-digit fields. If that tail is found, columns 0 to
            ' 16 of row 0 are overwritten from it, starting at position 3, just after "CJ".
            s1 = Right(inST, 36)
            If (Left(s1, 2) = "CJ") Then
                j1 = 3

                For i = 0 To 16
                    fstriNMExpand.iNM(0, i) = CInt(Val(Mid(s1, j1, 2)))
                    j1 = j1 + 2
                Next
            End If

        Catch ex As Exception

        End Try

    End Function
End Module
