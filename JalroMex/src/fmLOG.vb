Option Strict Off
Option Explicit On

'未設定などのログを表示するフォーム
Public Class fmLOG
    Inherits Form

    Shared _instance As fmLOG  'シングルトン

    Public Shared ReadOnly Property Instance() As fmLOG
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New fmLOG
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The box is created with New at declaration, so it already exists when the constructor docks
    ''' it to fill the client area.
    ''' </summary>
    Friend WithEvents Text1 As New TextBox

    Public Sub New()
        Text1.Multiline = True
        Text1.ScrollBars = ScrollBars.Both
        Text1.Dock = DockStyle.Fill
        Controls.Add(Text1)
        Name = "fmLOG"
        ' Reading MdiParentForm.Instance creates the main form if it is absent or disposed, so
        ' making the log window also makes the MDI parent.
        MdiParent = MdiParentForm.Instance
        Text = "ログ"
    End Sub
End Class
