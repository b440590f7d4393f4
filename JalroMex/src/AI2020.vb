Option Strict Off
Option Explicit On

Module AI2020
    '選択授業が変わったあとに置き直す。行数 intCRLTMAX は行の中身から数え直す
    '（SentakuEditAt は List の写しで RemoveCRLT するので、配列側の行数は変わっていない）
    Public Sub AllSJ_PrepareAI()
        Dim k, n As Integer
        For k = 1 To ChoiceCount
            Sentaku(k).Initialize()
            ' Clamping to the array's upper bound keeps the scan inside CRLT even when the stored
            ' count is larger.
            n = Math.Min(Sentaku(k).intCRLTMAX, Sentaku(k).CRLT.GetUpperBound(0))
            ' Trailing rows with all four fields at zero are dropped. Row 0 is never checked, so
            ' an all-empty list ends at 0.
            Do While n > 0 AndAlso Sentaku(k).CRLT(n).intC = 0 AndAlso Sentaku(k).CRLT(n).intR = 0 AndAlso Sentaku(k).CRLT(n).intL = 0 AndAlso Sentaku(k).CRLT(n).intT = 0
                n -= 1
            Loop
            Sentaku(k).intCRLTMAX = n
        Next
        sJSSETALL(False)
    End Sub
End Module
