Option Strict Off
Option Explicit On
Module basFileN
    '時間割データ（.idd/.ide/.idex）を読み込む作業用の表と設定

    'クラス・教科・教員の１行
    Public Structure tblCLTRidd
        Public strName As String
        Public strOPT() As Char     '12日×8時限＝96文字の"1"/"0"
        Public intNum As Short
        Public intEXR As Short
        Public intCount As Short
    End Structure

    '選択授業の１行
    Public Structure tblSENTAKUidd
        Public strName As String
        Public strOPT() As Char
        Public intNum As Short
        Public intCount As Short
        Public intTimes As Short
        Public intCLTMAX As Short
        ''' <summary>
        ''' initWrk sizes this to index 96, one entry per slot of the 96-slot grid, and the three
        ''' arrays below to index gconstSENCLTMAX.
        ''' </summary>
        Public intHnum() As Short
        Public intCnum() As Short
        Public intLnum() As Short
        Public intTnum() As Short
    End Structure

    '授業（コマ）の１件
    Public Structure tblJYUGYOidd
        Public intType As Short
        Public intNum As Short
        Public intCount As Short
        Public intErrCNT As Short
        Public intCnum As Short
        Public intLnum As Short
        Public intTnum As Short
        Public intHnum As Short
    End Structure

    ''' <summary>
    ''' These limits are passed to ReDim as upper bounds, so a table built from 600 has indices 0 to
    ''' 600, which is 601 rows in all.
    ''' </summary>
    Public Const gconstCLTRMAX As Short = 600   'クラス・教科・教員の上限
    Public Const gconstSENMAX As Short = 500    '選択授業の上限
    Public Const gconstSENCLTMAX As Short = 40  '選択授業１件のクラス・教科・教員の組の上限

    Public ClassCLTR() As tblCLTRidd
    Public LessonCLTR() As tblCLTRidd
    Public TeachCLTR() As tblCLTRidd
    Public Sentakuidd() As tblSENTAKUidd
    ''' <summary>
    ''' initWrk leaves this with a single element at index 0; unlike the other tables it gets no
    ''' preset size there.
    ''' </summary>
    Public KOMA() As tblJYUGYOidd

    Public gintJIKAN As Short, gintKEKKA As Short, gintShiko As Short
    Public gintKMAX As Short, gintNOKORI As Short
    Public gintCMAX As Short, gintLMAX As Short, gintTMAX As Short, gintJMAX As Short, gintSMAX As Short
    Public gintCNumMAX As Short, gintLNumMAX As Short, gintTNumMAX As Short, gintSNumMAX As Short
    Public gintDMAX As Short   '日数
    Public gintHMAX As Short   '時限数
    Public gintOptSetKamoku(2, 20) As Short
    Public gintYOBI(12) As Short

    '96コマの枠と、使う枠の通し番号
    Public gintobiNum(96) As Short
    Public gintNumobi(96) As Short
    Public obiMAX As Short

    Public IDEFLG As Short   '1: .ide/.idex を読んだ

    '印刷設定
    Public gstrRFontName As String
    Public gintRFontSize As Short
    Public gstrRFontBold As String, gstrRFontItalic As String, gstrRFontStrike As String, gstrRFontLine As String
    Public gintRPriterTateyo As Short, gintRPriterYokoyo As Short

    'ユーザー設定
    Public gstrUserID As String
    Public gflgHyoji As Short, gflgKyositu As Short, gflgSentaku As Short
    Public gintOption1 As Short, gintOption2 As Short, gintOption3 As Short, gintOption4 As Short
    Public gintTENA As Short, gintObiflg As Short, gintSenflg As Short, gintTateFlg As Short, gintLetters As Short

    'ヘルプ
    Public gstrAplPath As String = My.Application.Info.DirectoryPath
    Public GstrNameOfHelpP As String = ""
    Public PRCHelp As Process
    Public PINFHelp As ProcessStartInfo

    '読み込みの前に作業用の表を空にする
    Public Sub initWrk()
        Dim i As Short
        gintJIKAN = 0 : gintKEKKA = 0 : gintShiko = 0 : gintKMAX = 0 : gintNOKORI = 0
        gintCMAX = 0 : gintLMAX = 0 : gintTMAX = 0 : gintJMAX = 0 : gintSMAX = 0
        gintCNumMAX = 0 : gintLNumMAX = 0 : gintTNumMAX = 0 : gintSNumMAX = 0
        gintDMAX = 0 : gintHMAX = 0 : obiMAX = 0
        ReDim gintOptSetKamoku(2, 20)
        ReDim gintYOBI(12)
        ReDim gintobiNum(96)
        ReDim gintNumobi(96)
        ' Each new row starts with default values: its strName and strOPT are Nothing and its
        ' counts are zero.
        ReDim ClassCLTR(gconstCLTRMAX)
        ReDim LessonCLTR(gconstCLTRMAX)
        ReDim TeachCLTR(gconstCLTRMAX)
        ReDim KOMA(0)
        ' ReDim of the outer array gives rows whose inner arrays are Nothing. The loop below must
        ' follow it to give each of the 501 rows (0 to 500) arrays of their own.
        ReDim Sentakuidd(gconstSENMAX)
        For i = 0 To gconstSENMAX
            ReDim Sentakuidd(i).intHnum(96)
            ReDim Sentakuidd(i).intCnum(gconstSENCLTMAX)
            ReDim Sentakuidd(i).intLnum(gconstSENCLTMAX)
            ReDim Sentakuidd(i).intTnum(gconstSENCLTMAX)
        Next
    End Sub
End Module
