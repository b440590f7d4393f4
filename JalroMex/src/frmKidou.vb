Option Strict Off
Option Explicit On

'起動時のフォーム
Public Class frmKidou
    Inherits Form

    Shared _instance As frmKidou  'シングルトン

    Public Shared ReadOnly Property Instance() As frmKidou
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKidou
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The button fills the whole window, so the form is just this one button.
    ''' </summary>
    Friend WithEvents cmdOpen As New Button

    Public Sub New()
        cmdOpen.Text = "時間割データファイルを開く..."
        cmdOpen.Dock = DockStyle.Fill
        Controls.Add(cmdOpen)
        ClientSize = New Size(320, 80)
        Name = "frmKidou"
        Text = "さくらのＡＩ時間割 2023 Pro 体験版"
    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOpen.Click
        ' This reuses the main form's open routine, which returns early on an empty path. Reading
        ' Instance also creates the main form if needed.
        Call MdiParentForm.Instance.menuOpen_Click(eventSender, eventArgs)
    End Sub
End Class

Public Class frmKidouSP
    Inherits frmKidou

    ''' <summary>
    ''' Shadows hides the base Instance, so frmKidouSP keeps a singleton separate from frmKidou's,
    ''' and frmKidou.Instance never returns a frmKidouSP.
    ''' </summary>
    Shared _instance As frmKidouSP  'シングルトン

    Public Shared Shadows ReadOnly Property Instance() As frmKidouSP
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKidouSP
            End If
            Return _instance
        End Get
    End Property
End Class
