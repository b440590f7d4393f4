Option Strict Off
Option Explicit On

'全体の時間割（クラス×曜日時限）。frmClassJA・frmTeachJA も同じ表を描く
Public Class frmTenall2
    Inherits Form

    Shared _instance As frmTenall2  'シングルトン

    Public Shared ReadOnly Property Instance() As frmTenall2
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTenall2
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Grid row i-1 shows intNarabi entry i, and users cannot add rows.
    ''' </summary>
    Friend grdTena As New DataGridView
    ''' <summary>
    ''' Only the value 4 selects teachers; any other value selects classes.
    ''' </summary>
    Protected intKind As Integer = 1  '1:クラス 4:先生
    ''' <summary>
    ''' Index 0 is unused; the array is sized to gintTeach or gintClass by sNarabiSET.
    ''' </summary>
    Private intNarabi() As Integer    '表の行に並べる番号

    Public Sub New()
        grdTena.Dock = DockStyle.Fill
        grdTena.ReadOnly = True
        grdTena.AllowUserToAddRows = False
        grdTena.RowHeadersWidth = 120
        Controls.Add(grdTena)
        MdiParent = MdiParentForm.Instance
        ClientSize = New Size(800, 400)
        Name = "frmTenall2"
        Text = "全体の時間割"
    End Sub

    Private Sub frmTenall2_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' The order matters: ReDesigner reads intNarabi from sNarabiSET, and Paint writes into the
        ' rows that ReDesigner adds.
        sNarabiSET() : ReDesigner() : frmTenall2_Paint(Me)
    End Sub

    '行の並び：クラス（先生）の番号順
    Public Sub sNarabiSET()
        Dim i As Integer
        ' This keeps identity order: 3 classes give intNarabi 1, 2, 3, shown in grid rows 0..2.
        ReDim intNarabi(If(intKind = 4, gintTeach, gintClass))
        For i = 1 To UBound(intNarabi)
            intNarabi(i) = i
        Next i
    End Sub

    '列（曜日×時限）と行（クラス・先生の名前）を作る
    Public Sub ReDesigner()
        Dim d As Integer, h As Integer, i As Integer
        grdTena.Columns.Clear()
        For d = 1 To gintDay
            For h = 1 To gintHour
                grdTena.Columns.Add("D" & d & "H" & h, Trim(gstrDay(d)) & Trim(gstrHour(h)))
            Next h
        Next d
        ' A DataGridView without columns refuses new rows, so the row step is skipped when gintDay
        ' or gintHour is 0.
        If grdTena.Columns.Count = 0 Then Exit Sub
        For i = 1 To UBound(intNarabi)
            ' Rows.Add returns the new row's index, which is used to set that row's header to the
            ' trimmed name.
            grdTena.Rows(grdTena.Rows.Add()).HeaderCell.Value = Trim(If(intKind = 4, Teach(intNarabi(i)), Class_Renamed(intNarabi(i))).strName)
        Next i
    End Sub

    '各コマに配置した科目名を書く
    Public Sub frmTenall2_Paint(ByVal eventSender As Object)
        Dim d As Integer, h As Integer, i As Integer, e As Integer, n As Integer, L As Integer
        Dim cell As tblINDH2020, strL As String
        For i = 1 To UBound(intNarabi)
            n = intNarabi(i)
            For d = 1 To gintDay
                For h = 1 To gintHour
                    ' DDHH is indexed by day and then hour; intKind picks the teacher or class
                    ' table, and n is the number taken from intNarabi.
                    cell = If(intKind = 4, InTeach2020(n), InClass2020(n)).DDHH(d)(h)
                    strL = ""
                    ' Several entries in one slot are joined with 、, and a slot with no entries
                    ' leaves an empty cell.
                    For e = 1 To cell.IntNumZero
                        ' intLLgetin turns the entry into a lesson number, given intKind and n,
                        ' and that number indexes Lesson.
                        L = intLLgetin(cell.IntNKJH_AR(e).intNum, cell.IntNKJH_AR(e).intHOPT, cell.IntNKJH_AR(e).intKnum, 0, intKind, n)
                        If strL <> "" Then strL = strL & "、"
                        strL = strL & Trim(Lesson(L).strName)
                    Next e
                    ' The column index is (d-1)*gintHour + h-1: with 6 hours, day 2 hour 3 lands
                    ' in column 8.
                    grdTena.Rows(i - 1).Cells((d - 1) * gintHour + h - 1).Value = strL
                Next h
            Next d
        Next i
    End Sub
End Class

'クラスごとの時間割
Public Class frmClassJA
    Inherits frmTenall2

    Shared _instance As frmClassJA  'シングルトン

    Public Shared Shadows ReadOnly Property Instance() As frmClassJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassJA
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The base constructor runs first (grid, MDI parent); this one only replaces the name and
    ''' title, leaving intKind at 1.
    ''' </summary>
    Public Sub New()
        Name = "frmClassJA"
        Text = "クラスの時間割"
    End Sub

    ''' <summary>
    ''' This rebuilds the order, columns and rows before filling the cells, so it also works after
    ''' the class, day or hour counts change.
    ''' </summary>
    Public Sub frmClassJA_Paint(ByVal eventSender As Object)
        sNarabiSET() : ReDesigner() : frmTenall2_Paint(eventSender)
    End Sub
End Class

'先生ごとの時間割
Public Class frmTeachJA
    Inherits frmTenall2

    Shared _instance As frmTeachJA  'シングルトン

    Public Shared Shadows ReadOnly Property Instance() As frmTeachJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTeachJA
            End If
            Return _instance
        End Get
    End Property

    Public Sub New()
        ' intKind is set after the base constructor but before Load, so sNarabiSET sizes from
        ' gintTeach and Paint reads InTeach2020.
        intKind = 4
        Name = "frmTeachJA"
        Text = "先生の時間割"
    End Sub

    Public Sub frmTeachJA_Paint(ByVal eventSender As Object)
        ' This is the same rebuild as frmClassJA_Paint, applied to teachers.
        sNarabiSET() : ReDesigner() : frmTenall2_Paint(eventSender)
    End Sub
End Class
