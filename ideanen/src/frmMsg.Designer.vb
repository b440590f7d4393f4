<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim i As Integer
        Me.components = New System.ComponentModel.Container()
        Me.Pict1 = New System.Windows.Forms.PictureBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Pict1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pict1
        '
        Me.Pict1.Location = New System.Drawing.Point(12, 12)
        Me.Pict1.Name = "Pict1"
        Me.Pict1.Size = New System.Drawing.Size(32, 32)
        '
        'ImageList1 (九コマの空白の絵)
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        For i = 1 To 9
            Me.ImageList1.Images.Add(New System.Drawing.Bitmap(32, 32))
        Next
        '
        'frmMsg
        '
        Me.ClientSize = New System.Drawing.Size(240, 56)
        Me.Controls.Add(Me.Pict1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "読み込み中"
        CType(Me.Pict1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents Pict1 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
