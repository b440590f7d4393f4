' Holds the program's shared global state and the startup path. Main measures the screen and
' default font, checks registration and runs table initialisation on a second thread while images
' and a cursor load, then joins it. It optionally opens a file named on the command line through
' fintOpenFile, sets menu visibility by gintUsers and starts the message loop. fintOpenFile
' chooses a loader by extension and, once a load succeeds, hands off to SetREPandTena, which sets
' the mode, menus, title and the first windows shown. The remaining helpers step through guide
' messages, count teacher periods into Tjikan, and repaint open child forms.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Partial Module MainAndSub
    ''' <summary>
    ''' Main reads this after subGetReg(0): with 1 it hides a fixed set of menu and popup items and
    ''' shows frmKidou, and any other value shows them and frmKidouSP.
    ''' </summary>
    Public gintUsers As Integer '1=ibs/ikkan 0=ibk
    Public gstrUserID As String 'ユーザーIDを記録した時の文字列　9&+“-”+Soho
    Public GStrUSERLicence As String

    Public gstrUserName As String '名前
    Public gstrUserCName As String '学校名
    Public TranTBL() As Integer
    Public Lslist() As Integer
    Public ForceCloseAll As Boolean = False
    Public gstrCSVReg As String
    Public gstrPrtReg As String
    Public gstrLastFile As String

    Public VokFlg As Boolean = True

    Public gintSTANI As Integer '単位　0:年間　1:前期　3:後期
    Public gstrSNAME As String '表示中の先生名
    Public gstrSNAME1 As String '表示中の先生名
    Public gstrSNAME2 As String '表示中の先生名
    Public gintSansyo As Integer '参照する科目先生
    Public gintSNameSS As Integer '0:行 1:単　2:学年
    Public gintSNameSFlg As Integer
    Public gintSNameNFlg As Integer

    Public gintJTANI As Integer '単位　0:年間　1:前期　3:後期
    Public gstrSJNAME As String
    Public gintJNameJJ As Integer
    Public gintJNameSFlg As Integer
    Public gintJNameNFlg As Integer


    ''' <summary>
    ''' Unlike gintSTANI and gintJTANI, this is an array.
    ''' </summary>
    Public gintKTANI() As Integer '単位　0:年間　1:前期　3:後期
    Public gstrKJNAME As String
    Public gintKNameJJ As Integer
    Public gintKNameSFlg As Integer
    Public gintKNameNFlg As Integer
    Public gintDisp2 As Integer  '0:科目　1:教科


    ''' <summary>
    ''' Each call advances gintGuideNum and wraps it to 1 after it reaches gintGuideFLG, so
    ''' gintGuideFLG acts as the message count. For example, with gintGuideFLG = 3 and gintGuideNum
    ''' = 1, the call shows message 2 as "continued" and, on OK, recurses to show message 3. That
    ''' last message sets gintGuideFLG to 0, so later calls exit at once. An empty slot shows a
    ''' fallback text and leaves gintGuideFLG unchanged.
    ''' </summary>
    Public Sub subGuideMES() '初心者用ガイドメッセージ
        If gintGuideFLG = 0 Then Exit Sub
        Dim stat As MsgBoxResult
        Dim strTitle As String
        strTitle = "ガイドメッセージ"
        If gintGuideFLG = gintGuideNum Then
            gintGuideNum = 1
        Else
            gintGuideNum = gintGuideNum + 1
        End If

        If gstrGuideMES(gintGuideNum) = "" Then
            MsgBox("情報表示を確認して下さい", , strTitle)
        Else
            If (gintGuideFLG > gintGuideNum) And (gstrGuideMES(gintGuideNum) <> "") Then
                strTitle = "ガイドメッセージ(続きあり)"
                stat = MsgBox(gstrGuideMES(gintGuideNum) & vbCr & _
                              vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", _
                               , strTitle)
                If stat = vbOK Then
                    Call subGuideMES()
                End If
            Else
                MsgBox(gstrGuideMES(gintGuideNum) & vbCr & _
                       vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", _
                              , strTitle)

                gintGuideFLG = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills Tjikan per teacher: column 1 and column 2 count slots by the category fintLjikanT
    ''' returns, and column 0 is their total. Category 1 always counts in column 1. Category 2
    ''' counts in column 2 only when gintLCNT = 0, category 3 counts in column 1 only when
    ''' gintLSPCNT = 0, and category 4 counts in column 2 only when both are 0. Other values add
    ''' nothing. Example: three category 1 slots and two category 2 slots with gintLCNT = 1 give 3,
    ''' 0 and a total of 3.
    ''' </summary>
    Public Sub CountTjikan()
        Try
            Dim k As Integer, i As Integer, j As Integer

            ' The ReDim comes before the guard, so zero teachers, days or hours still leaves a
            ' freshly zeroed table. Any exception later leaves the counts made up to that slot.
            ReDim Tjikan(gintTeach + 1, 2)
            If gintTeach <= 0 Or gintDay <= 0 Or gintHour <= 0 Then Exit Sub
            For i = 1 To gintTeach
                For j = 1 To gintDay
                    For k = 1 To gintHour
                        Select Case PrintSettings.fintLjikanT(InTeach2020(i).DDHH(j)(k), i)
                            Case 1
                                Tjikan(i, 1) = Tjikan(i, 1) + 1
                                Tjikan(i, 0) = Tjikan(i, 0) + 1
                            Case 2
                                If gintLCNT = 0 Then
                                    Tjikan(i, 2) = Tjikan(i, 2) + 1
                                    Tjikan(i, 0) = Tjikan(i, 0) + 1
                                End If
                            Case 3
                                If gintLSPCNT = 0 Then
                                    Tjikan(i, 1) = Tjikan(i, 1) + 1
                                    Tjikan(i, 0) = Tjikan(i, 0) + 1
                                End If
                            Case 4
                                If gintLCNT = 0 AndAlso gintLSPCNT = 0 Then
                                    Tjikan(i, 2) = Tjikan(i, 2) + 1
                                    Tjikan(i, 0) = Tjikan(i, 0) + 1
                                End If
                        End Select
                    Next k
                Next j
            Next i
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Children are reached late-bound through Object. A frmTeachJA child is repainted through the
    ''' form's shared Instance with the child passed in, while a frmTeachJS child is called on
    ''' itself.
    ''' </summary>
    Public Sub UpdateTJAJS()
        Dim obj As Object
        For Each obj In MdiParentForm.Instance.MdiChildren
            If obj.Name = "frmTeachJA" Then
                frmTeachJA.Instance.frmTeachJA_Paint(obj)
            ElseIf obj.Name = "frmTeachJS" Then
                obj.frmTeachJS_Paint(obj)
            End If
        Next obj
    End Sub

    Public Sub updateCJAJS()
        Dim obj As Object
        For Each obj In MdiParentForm.Instance.MdiChildren
            If obj.Name = "frmClassJA" Then
                Call frmClassJA.Instance.frmClassJA_Paint(obj)
            ElseIf obj.Name = "frmClassJS" Then
                obj.frmClassJS_Paint(obj)
            End If
        Next obj
    End Sub

    ''' <summary>
    ''' Startup entry point. Because Application.Run sits in Finally, the main form's message loop
    ''' runs after a normal finish, an early Exit Sub or a swallowed exception alike.
    ''' </summary>
    Public Sub Main()

        Dim i As Integer
        Dim ithread As Threading.Thread

        gstrAplPath = "Z:ﾁﾆ\"

        gintCores = Environment.ProcessorCount

        ' Ratio of 12 to the default font height: a height of 12 gives 1.0 and a height of 15
        ' gives 0.8.
        GSngSysFntHRatio = 12 / SystemFonts.DefaultFont.Height
        gintResolution = Screen.PrimaryScreen.Bounds.Width
        ' End stops the process at once, before the second thread is started or any form is shown.
        If fiRegCheck() = 0 Then
            MsgBox("ユーザー登録が正しく行われていません。再度ｾｯﾄｱｯﾌﾟを行ってください。", MsgBoxStyle.Critical, "エラーメッセージ")
            End
        End If

        ' subInitTBL runs on its own thread while resources load below, and is waited for before a
        ' file is read into the tables it resets.
        ithread = New Threading.Thread(AddressOf subInitTBL)
        ithread.Start()

        ' Loads 64 mark images, New_Mark_0 to New_Mark_63, into ClsO by the same index.
        For i = 0 To 63
            ClsO(i) = My.Resources.ResourceManager.GetObject("New_Mark_" & CStr(i))
        Next i
        ' The resource names are numbered from 1 while the arrays are filled from 0, so i2000m1
        ' lands in SinG(0).
        For i = 0 To 7
            SinG(i) = My.Resources.ResourceManager.GetObject("i2000m" & CStr(i + 1))
            SinK(i) = My.Resources.ResourceManager.GetObject("i2000n" & CStr(i + 1))
        Next i

        PictIcnDrg = New Cursor(My.Resources._2003point2.Handle)
        PictIcnMou = Cursors.Default
        ithread.Join()

        Try
            TenaAflg = 0
            gintGuideMSG = CShort(GetSetting("zalnoLor", "OPTION", "GUIDEMSG", 0))
            gintGuideMSGB = CShort(GetSetting("zalnoLor", "OPTION", "GUIDEMSGB", 0))
            ' A missing or unusable directory leaves the current directory as it is. Errors here
            ' are dropped so startup continues.
            Try
                If System.IO.Directory.Exists(gstrAplPath) Then
                    ChDrive(gstrAplPath)
                    ChDir(gstrAplPath)
                End If

            Catch f As Exception

            End Try
            PrintSettings.gintPrinter = True
            TeianYSize = 0
            JyugyoYSize = 0



            SentakYSize = 0
            ' Element 0 is the executable, so only element 1 is treated as a file to open.
            Dim arguments() As String = System.Environment.GetCommandLineArgs
            If arguments IsNot Nothing Then
                If arguments.Length > 1 Then
                    If arguments(1) IsNot Nothing Then
                        If arguments(1) <> "" Then

                            ' On failure, this returns before the edition menus are set;
                            ' the message loop in Finally still shows the main form.
                            If fintOpenFile(arguments(1)) <> 0 Then Exit Sub
                        End If
                    End If
                End If
            End If


            Call PrintSettings.subGetReg(0)
            If gintUsers = 1 Then
                MdiParentForm.Instance.menuOptionSP.Visible = False
                MdiParentForm.Instance.menuSjyugyoA.Visible = False
                MdiParentForm.Instance.menuHAZUSHIDH.Visible = False
                MdiParentForm.Instance.pop1Kakikae.Visible = False
                MdiParentForm.Instance.pop2Kakikae.Visible = False
                MdiParentForm.Instance.menuKantanG.Visible = False
                MdiParentForm.Instance.pop2komaDel.Visible = False
                MdiParentForm.Instance.Pop1komaDel.Visible = False
                MdiParentForm.Instance.Pop1komaAdd.Visible = False
                MdiParentForm.Instance.Pop2komaAdd.Visible = False
                MdiParentForm.Instance.menuJSJs.Visible = False
                MdiParentForm.Instance.ToolsTohgoh.Visible = False
                MdiParentForm.Instance.MenuHanZen.Visible = False
                MdiParentForm.Instance.pop1HuriSeigen.Visible = False
                MdiParentForm.Instance.pop1HuriSeigenK.Visible = False
            Else
                MdiParentForm.Instance.menuOptionSP.Visible = True
                MdiParentForm.Instance.menuSjyugyoA.Visible = True
                MdiParentForm.Instance.menuHAZUSHIDH.Visible = True
                MdiParentForm.Instance.pop1Kakikae.Visible = True
                MdiParentForm.Instance.pop2Kakikae.Visible = True
                MdiParentForm.Instance.menuKantanG.Visible = True
                MdiParentForm.Instance.pop2komaDel.Visible = True
                MdiParentForm.Instance.Pop1komaDel.Visible = True
                MdiParentForm.Instance.Pop1komaAdd.Visible = True
                MdiParentForm.Instance.Pop2komaAdd.Visible = True
                MdiParentForm.Instance.menuJSJs.Visible = True
                MdiParentForm.Instance.ToolsTohgoh.Visible = True
                MdiParentForm.Instance.MenuHanZen.Visible = True
                MdiParentForm.Instance.pop1HuriSeigen.Visible = True
                MdiParentForm.Instance.pop1HuriSeigenK.Visible = True
            End If

            MdiParentForm.Instance.Visible = True
            ' The start-up form appears only when the command line is empty or holds nothing but
            ' the executable path, so no file argument was given.
            If Trim(Environment.CommandLine) = "" OrElse Environment.CommandLine.Replace("""", "").Trim = Application.ExecutablePath Then
                If gintUsers = 1 Then
                    frmKidou.Instance.Show(MdiParentForm.Instance)
                Else
                    frmKidouSP.Instance.Show(MdiParentForm.Instance)
                End If
            End If

        Catch ex As Exception

        Finally
            Application.Run(MdiParentForm.Instance)
        End Try


    End Sub

    '時間割ファイルを開いて表示する（コマンドライン、最近使ったファイル、起動フォーム）。開けないときは0以外
    Public Function fintOpenFile(ByVal ffname As String) As Integer
        ffname = Trim(ffname.Replace("""", "").Trim)


        '引数にファイル名が与えられた場合の処理

        If Left(ffname, 1) = """" Then
            Mid(ffname, 1, 1) = " "
        End If
        If Right(ffname, 1) = """" Then
            ffname = Left(ffname, Len(ffname) - 1)
        End If
        ffname = Trim(ffname)

        If FileExists(ffname) Then

            Call SeparatePathAndFile(Trim$(ffname), gstrDataPathName, gstrDataFileName)
            gstrDESTPATH = Trim$(ffname)
            ' Case-insensitive test on the last 3 or 4 characters: "x.IDE" and "x.idex" both take
            ' the funGetIdeFile branch, and any other extension goes to subGetiddFILE.
            If VB.LCase(Right$(Trim$(gstrDataFileName), 3)) = "ide" OrElse VB.LCase(Right$(Trim$(gstrDataFileName), 4)) = "idex" Then

                ' On failure, 1 is returned at once, so Main returns before the edition menus are
                ' set; its message loop still shows the main form.
                If funGetIdeFile(gstrDESTPATH) = 0 Then
                    MdiParentForm.Instance.Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName
                    Call subPutRecentFiles(gstrDataPathName & gstrDataFileName)
                Else
                    MdiParentForm.Instance.Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName & "（エラー）"
                    gstrDESTPATH = ""
                    gintModeFLG = 0
                    Call subMenuSET()
                    Return 1
                End If

            Else
                ' After a successful load, the last character of the name is set to "e", so
                ' "a.idd" becomes "a.ide" and a later save uses that name. gintUpdateFlg is set
                ' whether or not this load succeeded.
                If subGetiddFILE(gstrDESTPATH, "HCLTSJ") = 0 Then
                    Mid$(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
                    MdiParentForm.Instance.Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName
                    MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", , "確認")
                End If
                gintUpdateFlg = 1
            End If

            ' An empty destination path clears the file name instead of switching to edit mode and
            ' opening windows.
            If gstrDESTPATH = "" Then
                gstrDataFileName = ""
            Else
                Call SetREPandTena()
            End If
        End If

        ' InStr returns a position, and any nonzero value counts as True here. This also runs when
        ' no file was found, because it checks the name already held.
        If InStr(gstrDataFileName, "自動バックアップ.ide") Then
            MsgBox("自動バックアップファイルを開きました。名前を変えて保存して下さい", MsgBoxStyle.Critical, "保存して下さい")
            Call MdiParentForm.Instance.menuSaveAs_Click(MdiParentForm.Instance, New System.EventArgs())
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Switches to mode 2, rebuilds menus and the title, then chooses the first windows from
    ''' GintFileState: 1 shows and paints the auto report, and any other value sets up via
    ''' JKantan.Set_tNen and shows frmTestV.
    ''' </summary>
    Public Sub SetREPandTena()

        gintModeFLG = 2
        Call subMenuSET()

        MdiParentForm.Instance.Text = "さくらのＡＩ時間割 2023 Pro 体験版　" & gstrDataFileName
        If GintFileState = 1 Then
            frmAutoReport.Instance.Enabled = True
            frmAutoReport.Instance.Show()

            frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
            ' With Option Strict Off, the comparison yields True as -1, so the And passes
            ' gintAIRENDO's bits through. For example, a sum of 3 with gintAIRENDO = 1 gives 1,
            ' which is nonzero and shows frmTenall2, while a sum of 0 always gives 0.
            If ((LastSessionIndex + ChoiceCount > 0) And gintAIRENDO) <> 0 Then
                frmTenall2.Instance.Show()
                frmTenall2.Instance.WindowState = FormWindowState.Normal
                frmTenall2.Instance.Enabled = True
            End If
        Else
            Call JKantan.Set_tNen()
            frmTestV.Instance.Show()
        End If



    End Sub
End Module
