Option Strict Off
Option Explicit On

'クラスの一覧（クラスごとに１行の欄 Picture1(n)）
Public Class frmClassA
    Inherits Form

    Shared _instance As frmClassA  'シングルトン

    Public Shared ReadOnly Property Instance() As frmClassA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassA
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Rows are indexed by class number. Row 0 is created too but never shown, because the paint
    ''' loop starts at 1.
    ''' </summary>
    Private ReadOnly Rows As New List(Of PictureBox)
    Friend WithEvents _Command3_1 As New Button

    Public Sub New()
        Name = "frmClassA"
        Text = "クラス"
        MdiParent = MdiParentForm.Instance
        _Command3_1.Text = "戻る"
        Controls.Add(_Command3_1)
    End Sub

    'クラス n の行の欄（なければ作る）
    Public ReadOnly Property Picture1(ByVal n As Integer) As PictureBox
        Get
            ' The list grows until index n exists: asking for n = 5 on an empty list creates rows
            ' 0..5. Each new row sits 20 pixels below the previous one from Top 24, so row 5 is at
            ' 124. Rows are never removed.
            Do While Rows.Count <= n
                Rows.Add(New PictureBox With {.Name = "Picture1_" & Rows.Count, .Left = 0, .Top = 24 + 20 * Rows.Count, .Width = 240, .Height = 20, .Visible = False})
                Controls.Add(Rows(Rows.Count - 1))
            Loop
            Return Rows(n)
        End Get
    End Property

    'クラスごとに名前をクラスの色で描く。選択中（gcurPoint）の行は色をつける
    Public Sub frmClassA_Paint(ByVal eventSender As Object)
        Dim i As Integer
        ' The loop runs to the larger of gintClass and the last row, so rows left over from a
        ' larger count are hidden rather than removed. With rows 0..7 and gintClass 5, rows 6 and
        ' 7 are hidden.
        For i = 1 To Math.Max(gintClass, Rows.Count - 1)
            Picture1(i).Visible = (i <= gintClass)
            If i <= gintClass Then
                Dim b As New Bitmap(Picture1(i).Width, Picture1(i).Height)
                ' Each visible row gets a fresh bitmap whose text colour is lngColor, converted
                ' from an OLE colour value.
                Using g As Graphics = Graphics.FromImage(b), br As New SolidBrush(ColorTranslator.FromOle(Class_Renamed(i).lngColor))
                    g.Clear(If(i = gcurPoint, Color.LightYellow, Color.White))
                    g.DrawString(i & " " & Trim(Class_Renamed(i).strName), Font, br, 0, 2)
                End Using
                Picture1(i).Image = b
            End If
        Next
    End Sub

    '選択中の行を 1..gintClass に戻して描き直す
    Public Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _Command3_1.Click
        ' The selection is clamped to gintClass first and then to 1, so with gintClass 0 it ends
        ' at 1.
        If gcurPoint > gintClass Then gcurPoint = gintClass
        If gcurPoint < 1 Then gcurPoint = 1
        frmClassA_Paint(Me)
    End Sub
End Class
