Option Strict Off
Option Explicit On

Module JKantan
    '学年の表（簡単設定）：学年名（クラスの strZoku1）とその学年のクラス
    Public Structure tblNen
        Public strName As String
        Public strClass As String  'クラス名を「、」でつないだもの
    End Structure
    Public tNen() As tblNen
    Public intNenMAX As Integer

    Public Sub Set_tNen()
        Dim i As Integer, n As Integer
        intNenMAX = 0
        ' Sized by the class count, since there cannot be more grades than classes. Grades start
        ' at index 1.
        ReDim tNen(gintClass)
        For i = 1 To gintClass
            For n = 1 To intNenMAX
                If tNen(n).strName = Class_Renamed(i).strZoku1 Then Exit For
            Next n
            ' An unmatched search leaves n at intNenMAX + 1, which is the new grade's index.
            ' strZoku1 values A, B, A give grade A with classes 1 and 3, and grade B with class 2.
            If n > intNenMAX Then
                intNenMAX = n
                tNen(n).strName = Class_Renamed(i).strZoku1
                tNen(n).strClass = Trim(Class_Renamed(i).strName)
            Else
                tNen(n).strClass = tNen(n).strClass & "、" & Trim(Class_Renamed(i).strName)
            End If
        Next i
    End Sub
End Module
