' Holds shared helpers for file paths, the mouse cursor and quoted strings. SetMousePtr keeps a
' module-level count of open wait requests, so nested wait and default calls must come in pairs
' for the cursor to return to normal.
Imports System.Windows.Forms

Module basCommon
    Public Const gstrSEP_DIR = "\"
    Public Const gstrSEP_DRIVE = ":"
    Public Const gstrSEP_DIRALT = "/"
    Public Const gstrQUOTE = """"

    Public gintMOUSE_HOURGLASS As Cursor = Cursors.WaitCursor
    Public gintMOUSE_DEFAULT As Cursor = Cursors.Default

    ''' <summary>
    ''' Returns False for an empty path, or when the folder or file is missing. A bare file name
    ''' is looked for in the current folder.
    ''' </summary>
    Public Function FileExists(strPathName As String) As Boolean
        If strPathName <> "" Then
        Dim DirTest As String
            DirTest = System.IO.Path.GetDirectoryName(strPathName)
            If DirTest = "" OrElse System.IO.Directory.Exists(DirTest) = True Then
                If System.IO.File.Exists(strPathName) Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Private intWaitCount As Int32

    ''' <summary>
    ''' WaitCursor adds one and Default takes one away, never going below zero; the cursor stays
    ''' busy while the count is above zero, so two waits and one default still show the wait cursor.
    ''' </summary>
    Public Sub SetMousePtr(ByRef intMousePtr As Cursor)
        Select Case intMousePtr
            Case Cursors.WaitCursor
                intWaitCount += 1
            Case Cursors.Default
                intWaitCount -= 1
                If intWaitCount < 0 Then intWaitCount = 0
            ' Any other cursor is shown at once and leaves the count unchanged.
            Case Else
                Cursor.Current = intMousePtr
                Exit Sub
        End Select
        If intWaitCount > 0 Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
    Public Sub SeparatePathAndFileName(ByRef FullPath As String, Optional ByRef Path As String = "", Optional ByRef FileName As String = "")
        FileName = IO.Path.GetFileName(FullPath)
        ' For "C:\a\b.txt" this gives Path "C:\a" and FileName "b.txt".
        Path = IO.Path.GetDirectoryName(FullPath)

    End Sub

    Public Function strUnQuoteString(strQuotedString As String)
        strQuotedString = Trim(strQuotedString)
        If Mid$(strQuotedString, 1, 1) = gstrQUOTE Then
            ' A lone quote character is left as it is, since only a string longer than one
            ' character is stripped.
            If Len(strQuotedString) > 1 AndAlso Right$(strQuotedString, 1) = gstrQUOTE Then
                strQuotedString = Mid$(strQuotedString, 2, Len(strQuotedString) - 2)
            End If
        End If
        Return strQuotedString
    End Function

End Module
