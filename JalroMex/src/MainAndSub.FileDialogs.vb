' Asks the user for a file name through the main form's shared open and save dialogs and returns
' the full path, or an empty string on cancel or error. Outside text mode it skips the dialogs and
' hands back a reusable temporary file whose path is stored in the per-user settings. The intSEL
' code picks the title, filters and default extension, and also which dialog is shown.
' Non-negative codes other than 11 show the open dialog, while 11 and the negative codes show the
' save dialog. The chosen name is copied into the other dialog, and the open dialog's name is then
' passed to SeparatePathAndFile with gstrGetPath and gstrGetFile. Both dialogs keep their settings
' between calls, so a case that leaves a property unset inherits it from an earlier call.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Module MainAndSub
    '---------------------------------------------------------------------------
    '　機能：ファイル名の取得
    '　引数：intSEL -    FALSE:保存,TRUE:読込
    '　　　：strFilename -  ファイル名
    '　戻値： ファイル名
    '---------------------------------------------------------------------------
    Public Function fstrGetPathName(intSEL As Integer, ByRef strFilename As String) As String
        '作業用
        fstrGetPathName = "" '警告対応 2016 10 22

        ' Outside text mode no dialog is shown. intSEL and strFilename are ignored, and the path
        ' of a temporary file is returned instead. The same file is reused across calls and runs
        ' as long as it still exists, because its path is kept with SaveSetting under
        ' jalroMexT/OPTION/TEMPPATH.
        If GBolTextFile = False Then
            ' The stored path is read back on every call; a missing setting gives the default "",
            ' which forces a new temporary file to be created below.
            TempFileN = GetSetting("jalroMexT", "OPTION", "TEMPPATH", "")
            ' A stored path is reused only while the file is still on disk; if it was deleted, for
            ' example by a temp folder cleanup, a fresh one is made. OrElse stops File.Exists from
            ' ever being asked about an empty name.
            If TempFileN = "" OrElse File.Exists(TempFileN) = False Then
                ' GetTempFileName creates an empty file on disk and returns its full path, so the
                ' file already exists when the caller receives the name. It throws when it cannot
                ' (the temp folder full or not writable); the name is then left empty.
                Try
                    TempFileN = Path.GetTempFileName()
                Catch
                    ' Clearing the name here sends control into the fallback below rather than
                    ' letting the exception leave the function.
                    TempFileN = ""
                End Try
                ' An empty name or the literal "0" both count as failure of the first attempt and
                ' lead to the fallback folder under the temp path.
                If TempFileN = "" OrElse TempFileN = "0" Then
                    '第２の一時ファイル名
                    TempFileN = Path.GetTempPath() + "Welsano\" '警告対応 2016 10 22
                    ' CreateDirectory does nothing if the folder already exists, so repeated
                    ' fallbacks share one folder. This branch is outside the Try further down, so
                    ' an exception here, or from CreateText, reaches the caller directly.
                    Directory.CreateDirectory(TempFileN)
                    ' GetRandomFileName only makes up a name and touches no disk, so the file
                    ' itself is created on the next line.
                    TempFileN = TempFileN + Path.GetRandomFileName() '警告対応 2016 10 22
                    ' CreateText opens a writer on a new empty file; closing it at once leaves the
                    ' empty file behind and releases the handle, so the caller receives an
                    ' existing, unlocked file just as GetTempFileName would give.
                    File.CreateText(TempFileN).Close()
                End If
            End If
            ' The path is saved on every call, including when the stored one was reused unchanged,
            ' so the next call and the next run find the same file.
            SaveSetting("jalroMexT", "OPTION", "TEMPPATH", TempFileN)
            ' Exit Function keeps this branch from clearing gstrGetPath and gstrGetFile or
            ' touching either dialog.
            fstrGetPathName = TempFileN
            Exit Function
        End If

        ' The result starts empty so that cases which assign nothing, or assign only on success
        ' (13, 14, -12), still return "" on cancel.
        fstrGetPathName = ""

        ' Both globals are cleared before any dialog opens; they are filled again only after the
        ' Select or in the Catch.
        gstrGetPath = ""
        gstrGetFile = ""
        ' Any exception in the dialog setup, in a path call or in the split after the Select lands
        ' in the Catch at the end, which returns "" instead of passing the error on.
        Try
            ' Non-negative codes mostly read an existing file and negative codes mostly name an
            ' output file; each case sets the same properties on both dialogs even though only one
            ' of them is shown, so the other one is ready for a later call.
            Select Case intSEL
            ' DefaultExt is empty and the only filter is all files, so the name comes back exactly
            ' as the user picked it, with no extension added.
            Case 0
                'OpenかSaveで保存するフォルダが違う 2022 02 07
                MdiParentForm.Instance.CmnDialogOpen.Title = "ファイルを指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "ファイルを指定"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ""
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ""
                MdiParentForm.Instance.CmnDialogOpen.Filter = "すべてのファイル (*.*)|*.*" 'マニュアルをsecond.pdfなど 2021 02 27
                MdiParentForm.Instance.CmnDialogSave.Filter = "すべてのファイル (*.*)|*.*" 'マニュアルをsecond.pdfなど 2021 02 27
                ' CheckFileExists and CheckPathExists make the open dialog itself refuse a name
                ' that is not on disk, so on success the returned path points at an existing file.
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                ' Only Cancel counts as refusal; any other result is taken as a choice. Passing
                ' the main form makes it the owner, so the dialog stays modal over it.
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    ' Copying the choice into the save dialog means a later save call starts from
                    ' the file just opened.
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Same flow as case 0, restricted to .idd files and with .idd as the default
            ' extension.
            Case 1
                MdiParentForm.Instance.CmnDialogOpen.Title = "古いバージョンの時間割データファイルを指定してください"
                MdiParentForm.Instance.CmnDialogSave.Title = "古いバージョンの時間割データファイルを指定してください"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".idd"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idd"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "以前の時間割データ (*.idd)|*.idd"
                MdiParentForm.Instance.CmnDialogSave.Filter = "以前の時間割データ (*.idd)|*.idd"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' The open filter lists .idex first and .ide second, while the default extension is
            ' .ide.
            Case 2
                'OpenかSaveで保存するフォルダが違う 2022 02 07
                MdiParentForm.Instance.CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".ide"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".ide"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Code 30 narrows the choice to .idex alone; code 3 shows a combined .idex and .ide
            ' entry first and also offers .idd files, so one call can pick either data format or
            ' the older one.
            Case 3, 30
                'OpenかSaveで保存するフォルダが違う 2022 02 07
                MdiParentForm.Instance.CmnDialogOpen.Title = "時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                ' This test inside the shared case is the only place where 3 and 30 differ.
                If intSEL = 30 Then
                    MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".idex"
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idex"
                    MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex"
                    MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"
                Else
                    MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".ide"
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".ide"
                    MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                    MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd"
                End If
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Reads a .idx file, and the filter also lets the user switch to .txt or any file.
            Case 4
                'OpenかSaveで保存するフォルダが違う 2022 02 07
                MdiParentForm.Instance.CmnDialogOpen.Title = "授業の簡単設定データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "授業の簡単設定データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".idx"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idx"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' The open dialog is shown here, but with CheckFileExists and CheckPathExists off it
            ' also accepts a name that does not exist yet, so the caller must not assume the file
            ' is on disk.
            Case 8 'CSV
                MdiParentForm.Instance.CmnDialogOpen.Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                'OpenとSaveで違うことを指定する 2024 02 16
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".txt"
                ' FilterIndex and OverwritePrompt below are set on the save dialog, which this
                ' case does not show; they stay in place for a later save call.
                MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1                    'テキストがデフォルト選択
                ' The open filter offers only .txt and .csv, while the save filter adds an
                ' all-files entry.
                MdiParentForm.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv"
                MdiParentForm.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True


                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Same pattern as case 8 for .dat files; the open dialog's first entry lists .dat and
            ' .txt together, and a missing file is accepted as well.
            Case 9
                MdiParentForm.Instance.CmnDialogOpen.Title = "教室テキストデータファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "教室テキストデータファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                'OpenとSaveで違うことを指定する 2024 02 16
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".dat"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".dat"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "教室テキストデータ (*.dat;*.txt)|*.dat;*.txt|CSV形式データ (*.csv)|*.csv"
                MdiParentForm.Instance.CmnDialogSave.Filter = "教室テキストデータ (*.dat)|*.dat|テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Same as case 8, but the open filter also offers .dat and all files, so the two
            ' dialogs show the same four entries.
            Case 10
                MdiParentForm.Instance.CmnDialogOpen.Title = "先生順テキストデータファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "先生順テキストデータファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                'OpenとSaveで違うことを指定する 2024 02 16
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1                    'テキストがデフォルト選択
                MdiParentForm.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Only the save dialog gets a filter and default extension; the open dialog's filter
            ' stays whatever an earlier call set, which does not matter because it is not shown
            ' here.
            Case 11
                MdiParentForm.Instance.CmnDialogOpen.Title = "保存する画像ファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "保存する画像ファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".bmp"
                MdiParentForm.Instance.CmnDialogSave.Filter = "Bitmap形式画像ファイル (*.bmp)|*.bmp"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                ' Only the save dialog is shown in this case, and the .bmp filter and DefaultExt
                ' are set on it alone. The chosen name goes to the open dialog, which the end of
                ' the function splits.
                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogSave.FileName
                Else
                    fstrGetPathName = ""
                End If

            ' Selects a .idex or .ide file to combine with the current data. The dialog is shown
            ' without an owner, and on cancel the result stays the empty string set before the
            ' Select.
            Case 13 '時間割データファイル名を結合指定
                MdiParentForm.Instance.CmnDialogOpen.Title = "結合する時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "結合する時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".ide"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".ide"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                ' The save dialog is set to .ide only but is not shown by this case; the setting
                ' stays in place for a later call.
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                End If

            ' Same as case 13 for linking files, except that DefaultExt is not set on either
            ' dialog, so it stays at whatever the previous call left.
            Case 14 '時間割データファイル名を連結指定
                MdiParentForm.Instance.CmnDialogOpen.Title = "連結する時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogSave.Title = "連結する時間割データファイル名を指定（入力）"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                If MdiParentForm.Instance.CmnDialogOpen.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogSave.FileName = MdiParentForm.Instance.CmnDialogOpen.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                End If
            ' Shows the save dialog for a data file. When strFilename names a folder that exists,
            ' both dialogs open there; its extension chooses the preselected filter entry.
            Case -2
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"

                ' The passed name is placed in both dialogs before the folder test, so the save
                ' dialog is prefilled with it.
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename

                ' The test against "" also covers Nothing, since VB compares Nothing equal to "",
                ' and AndAlso keeps GetDirectoryName from seeing it. A bare name such as "a.ide"
                ' yields an empty folder, Directory.Exists returns False, and InitialDirectory
                ' keeps its earlier value.
                If strFilename <> "" AndAlso Directory.Exists(Path.GetDirectoryName(strFilename)) = True Then

                    MdiParentForm.Instance.CmnDialogSave.InitialDirectory = Path.GetDirectoryName(strFilename)
                End If
                If strFilename <> "" AndAlso Directory.Exists(Path.GetDirectoryName(strFilename)) = True Then

                    MdiParentForm.Instance.CmnDialogOpen.InitialDirectory = Path.GetDirectoryName(strFilename)
                End If
                ' Entry 1 is .idex and entry 2 is .ide, so FilterIndex below uses 1-based
                ' positions in this string.
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"

                ' The comparison is exact and case-sensitive: "plan.ide" gives ".ide", so
                ' FilterIndex 2 and DefaultExt ".ide"; "plan.IDE" or "plan.idex" gives a different
                ' extension and falls to .idex with FilterIndex 1.
                If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso Path.GetExtension(strFilename) = ".ide" Then
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = Path.GetExtension(strFilename)
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 2
                Else
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idex"
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1
                End If
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True
                ' CheckPathExists on the save dialog rejects a name in a folder that does not
                ' exist, and it stays on for later save calls.
                MdiParentForm.Instance.CmnDialogSave.CheckPathExists = True
                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' Like case -2, but the filter is cut down to a single type, so the user cannot switch
            ' between .ide and .idex in the dialog.
            Case -20
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"

                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename

                If strFilename <> "" AndAlso Directory.Exists(Path.GetDirectoryName(strFilename)) = True Then

                    MdiParentForm.Instance.CmnDialogSave.InitialDirectory = Path.GetDirectoryName(strFilename)
                End If
                If strFilename <> "" AndAlso Directory.Exists(Path.GetDirectoryName(strFilename)) = True Then

                    MdiParentForm.Instance.CmnDialogOpen.InitialDirectory = Path.GetDirectoryName(strFilename)
                End If
                ' This two-entry filter is replaced straight away by one of the single-entry
                ' filters below, so it has no effect on what the dialog shows.
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"

                ' Example: "x.ide" keeps the .ide-only filter; an empty name, Nothing or "x.idex"
                ' gets the .idex-only filter. With one entry either way, FilterIndex 1 is the only
                ' valid choice.
                If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso Path.GetExtension(strFilename) = ".ide" Then '警告対応s 2016 10 22
                    MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".ide"
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1 '警告対応s 2016 10 22
                Else
                    MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idex"
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1 '警告対応s 2016 10 22
                End If
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True
                MdiParentForm.Instance.CmnDialogSave.CheckPathExists = True
                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' Names an output .idx file; the CheckFileExists and CheckPathExists values set here
            ' apply only to the open dialog, which this case does not show.
            Case -4
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.Filter = "授業簡単設定データ (*.idx)|*.idx"
                MdiParentForm.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx"
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".idx"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idx"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' Names an output text file; DefaultExt .txt is added to a name typed without an
            ' extension, and OverwritePrompt asks before an existing file is replaced.
            Case -8
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先のテキストファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先のテキストファイル名を指定"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1                    'テキストがデフォルト選択
                MdiParentForm.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' Same settings as case -8 with a different title.
            Case -10
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先の先生順テキストデータファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先の先生順テキストデータファイル名を指定"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".txt"
                MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1                    'テキストがデフォルト選択
                MdiParentForm.Instance.CmnDialogOpen.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' Neither dialog's FileName is set from strFilename, so the save dialog starts with
            ' the name left by the previous call; strFilename only chooses between entry 1 (.idex)
            ' and entry 2 (.ide) exactly as in case -2.
            Case -12
                MdiParentForm.Instance.CmnDialogOpen.Title = "分割して出力する先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "分割して出力する先のファイル名を指定"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                MdiParentForm.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide"
                If strFilename IsNot Nothing AndAlso strFilename <> "" AndAlso Path.GetExtension(strFilename) = ".ide" Then
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = Path.GetExtension(strFilename)
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 2
                Else
                    MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".idex"
                    MdiParentForm.Instance.CmnDialogSave.FilterIndex = 1
                End If
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = True
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = True
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True

                ' Shown without an owner, and with no Else: on cancel the function returns the ""
                ' set before the Select.
                If MdiParentForm.Instance.CmnDialogSave.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                End If

            ' Names an output .html or .htm file; with all files as a third entry, a different
            ' extension can be kept.
            Case -16
                MdiParentForm.Instance.CmnDialogOpen.Title = "出力先のHTMLファイル名を指定"
                MdiParentForm.Instance.CmnDialogSave.Title = "出力先のHTMLファイル名を指定"
                MdiParentForm.Instance.CmnDialogOpen.FileName = strFilename
                MdiParentForm.Instance.CmnDialogSave.FileName = strFilename
                MdiParentForm.Instance.CmnDialogOpen.DefaultExt = ".html"
                MdiParentForm.Instance.CmnDialogSave.DefaultExt = ".html"
                MdiParentForm.Instance.CmnDialogOpen.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogSave.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*"
                MdiParentForm.Instance.CmnDialogOpen.CheckFileExists = False
                MdiParentForm.Instance.CmnDialogOpen.CheckPathExists = False
                MdiParentForm.Instance.CmnDialogOpen.ShowReadOnly = False
                MdiParentForm.Instance.CmnDialogSave.OverwritePrompt = True
                If MdiParentForm.Instance.CmnDialogSave.ShowDialog(MdiParentForm.Instance) <> Windows.Forms.DialogResult.Cancel Then
                    MdiParentForm.Instance.CmnDialogOpen.FileName = MdiParentForm.Instance.CmnDialogSave.FileName
                    fstrGetPathName = MdiParentForm.Instance.CmnDialogOpen.FileName
                Else
                    fstrGetPathName = ""
                End If
            ' These codes, and any value not listed in the Select, open no dialog and return "".
            ' The split after End Select still runs on whatever name the open dialog holds from an
            ' earlier call.
            Case -19 'CSV時間割出力
            Case -18
            Case -17
            Case -15
            Case -14
            Case -13
            Case -11
            Case -9
            Case -7
            Case -6
            Case -5
            Case -3
            Case -1
            Case 5
            Case 6
            Case 7
            Case 12

            End Select
            '拡張子で分けたときにファイルルート内容を一度リセットすることを止める　2020 08 08
            SeparatePathAndFile(MdiParentForm.Instance.CmnDialogOpen.FileName, gstrGetPath, gstrGetFile)

        Catch ex As Exception
            ' On any exception the globals get the process's current directory and the name passed
            ' in, and "" is returned; Exit Function skips nothing further, because the Catch is
            ' the last step.
            gstrGetPath = CurDir()
            gstrGetFile = strFilename
            fstrGetPathName = ""
            Exit Function
        End Try
    End Function
End Module
