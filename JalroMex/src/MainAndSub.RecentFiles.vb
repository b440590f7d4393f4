' Keeps a most-recent-first list of file paths in the per-user Visual Basic settings store and
' shows it in the File menu. In section Recent, the key Num holds the count and the keys "1" to
' Num hold the paths. subPutRecentFiles pushes a path to the top, and subCutRecentFiles removes a
' path after the user confirms. RegSort deletes an entry by position, clears the menu's recent
' items and calls subGetRecentFiles to rebuild them from the saved keys.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module MainAndSub

    ''' <summary>
    ''' Builds a menu entry for each saved slot. A count above 20 is capped, and the cap is written
    ''' back to the settings.
    ''' </summary>
    Sub subGetRecentFiles()
        On Error Resume Next
        Dim cnt As Short
        Dim item As String
        giRecentNumber = VB.GetSetting("jalroMexT", "Recent", "Num", CType(0, String))
        If giRecentNumber = 0 Then Exit Sub
        If giRecentNumber > 20 Then
            giRecentNumber = 20
            VB.SaveSetting("jalroMexT", "Recent", "Num", giRecentNumber.ToString)
        End If
        For cnt = 1 To giRecentNumber
            item = VB.GetSetting("jalroMexT", "Recent", CType(cnt, String), "")
            ' Recent items occupy dropdown positions 11 to 10 plus the count, which is the range
            ' RegSort removes at index 11.
            MdiParentForm.Instance.menuFile.DropDownItems.Insert(cnt + 10, New ToolStripMenuItem(item))
            MdiParentForm.Instance.menuFile.DropDownItems(cnt + 10).MergeIndex = cnt
            MdiParentForm.Instance.menuFile.DropDownItems(cnt + 10).Name = "MRecent" & cnt.ToString
            ' Removing the handler before adding it keeps a rebuilt item from getting the click
            ' handler twice.
            RemoveHandler MdiParentForm.Instance.menuFile.DropDownItems(cnt + 10).Click, AddressOf MdiParentForm.Instance.MRecent_Click
            AddHandler MdiParentForm.Instance.menuFile.DropDownItems(cnt + 10).Click, AddressOf MdiParentForm.Instance.MRecent_Click
            MdiParentForm.Instance.MRecent.Visible = False
        Next cnt
        RemoveHandler MdiParentForm.Instance.menuFile.DropDown.KeyUp, AddressOf MdiParentForm.Instance.MRecent_Keydown
        AddHandler MdiParentForm.Instance.menuFile.DropDown.KeyUp, AddressOf MdiParentForm.Instance.MRecent_Keydown
    End Sub

    '最近つかったファイルを更新
    Sub subPutRecentFiles(sAddFile As String)
        ' Moves each slot down one and puts the new path in slot 1. It stops when the value pushed
        ' out is the new path or empty, so a duplicate moves to the top without growing the list.
        ' Example: [A,B,C] plus B gives [B,A,C]; plus D gives [D,A,B,C] with Num 4.
        Dim i As Short
        Dim sFile1, sFile2 As String
        giRecentNumber = VB.GetSetting("jalroMexT", "Recent", "Num", CType(0, String))
        If sAddFile = "" Then
            Exit Sub
        End If
        VB.SaveSetting("jalroMexT", "USER", "LastFile", sAddFile)
        sFile2 = sAddFile
        For i = 1 To giRecentNumber
            sFile1 = VB.GetSetting("jalroMexT", "Recent", CType(i, String), "")
            VB.SaveSetting("jalroMexT", "Recent", CType(i, String), sFile2)
            If sFile1 = sAddFile Then
                Exit Sub
            End If
            If sFile1 = "" Then
                Exit Sub
            End If
            sFile2 = sFile1
        Next i
        ' With no entries the loop never runs, so the new path is written to slot 1 here.
        If giRecentNumber = 0 Then
            VB.SaveSetting("jalroMexT", "Recent", CType(1, String), sFile2)
            VB.SaveSetting("jalroMexT", "Recent", "Num", CType(1, String))
        End If
        giRecentNumber = giRecentNumber + 1
        VB.SaveSetting("jalroMexT", "Recent", CType(giRecentNumber, String), sFile2)
        VB.SaveSetting("jalroMexT", "Recent", "Num", CType(giRecentNumber, String))
    End Sub

    ''' <summary>
    ''' Index 0 only clears and rebuilds the menu. Any other index removes that slot and closes the
    ''' gap; for example, [A,B,C,D] with Index 2 becomes [A,C,D].
    ''' </summary>
    Sub RegSort(Index As Short)
        Dim iMax As Integer
        Dim cnt As Integer
        Dim sTemp As String
        If Index <> 0 Then
            VB.DeleteSetting("jalroMexT", "Recent", CType(Index, String))
            iMax = VB.GetSetting("jalroMexT", "Recent", "Num", "")
            If Index < iMax Then
                For cnt = Index + 1 To iMax
                    sTemp = VB.GetSetting("jalroMexT", "Recent", CType(cnt, String), "")
                    VB.SaveSetting("jalroMexT", "Recent", CType(cnt - 1, String), sTemp)
                Next cnt
            End If
            ' When Index equals iMax, that key was already deleted above.
            If iMax <> 1 And Index <> iMax Then VB.DeleteSetting("jalroMexT", "Recent", CType(iMax, String))
            VB.SaveSetting("jalroMexT", "Recent", "Num", CType(iMax - 1, String))
            ' Removes iMax items at position 11, which are the recent items built before the count
            ' dropped.
            For cnt = 1 To iMax
                MdiParentForm.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next cnt
        Else
            ' The loop bounds are fixed on entry, so this removes Count minus 12 items and leaves
            ' the last dropdown item in place.
            For cnt = 11 To MdiParentForm.Instance.menuFile.DropDownItems.Count - 2
                MdiParentForm.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next cnt
        End If
        subGetRecentFiles()
    End Sub

    '最近扱ったファイルを削除
    Sub subCutRecentFiles(ByRef sCutFile As String)
        On Error Resume Next
        Dim cnt As Short
        Dim sFile1, sFile2 As String
        giRecentNumber = VB.GetSetting("jalroMexT", "Recent", "Num", CType(0, String))
        giRecentNumMAX = VB.GetSetting("jalroMexT", "Recent", "Max", CType(12, String))

        If sCutFile = "" Then
            Exit Sub
        End If
        If MsgBox(sCutFile & "を最近扱ったファイルリストから削除しますか", MsgBoxStyle.YesNo, "削除の確認") = MsgBoxResult.No Then
            Exit Sub
        End If
        '自動的にロードする項目ならクリア
        If sCutFile = VB.GetSetting("jalroMexT", "USER", "LastFile", "") Then
            VB.SaveSetting("jalroMexT", "USER", "LastFile", "")
            gstrLastFile = ""
        End If

        ' With one entry or none, the list is cleared without comparing the path.
        If giRecentNumber = 1 Or giRecentNumber <= 0 Then
            giRecentNumber = 0
            VB.SaveSetting("jalroMexT", "Recent", "Num", CType(0, String))
            VB.SaveSetting("jalroMexT", "Recent", "1", "")
            Exit Sub
        Else
            ' Takes out the last entry, then works from the end toward slot 1. Each slot gets the
            ' value from the slot after it, until the value being moved is the path to cut.
            ' Example: cutting B from [A,B,C,D] gives [A,C,D] with Num 3.
            sFile1 = VB.GetSetting("jalroMexT", "Recent", CType(giRecentNumber, String), "")
            VB.SaveSetting("jalroMexT", "Recent", "Num", CStr(giRecentNumber - 1))
            VB.SaveSetting("jalroMexT", "Recent", CStr(giRecentNumber), "")
            giRecentNumber = giRecentNumber - 1
            For cnt = giRecentNumber To 1 Step -1
                If sFile1 = sCutFile Then
                    Exit For
                End If
                sFile2 = VB.GetSetting("jalroMexT", "Recent", CType(cnt, String), "")
                VB.SaveSetting("jalroMexT", "Recent", CType(cnt, String), sFile1)
                sFile1 = sFile2
            Next cnt
            Exit Sub
        End If
    End Sub

End Module
