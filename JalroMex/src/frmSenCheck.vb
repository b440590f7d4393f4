''' <summary>
''' Hands out one shared instance of a form built on frmSentakuBase, creating a new one on first
''' request or once the previous one has been disposed.
''' </summary>
Public Class frmSenCheck
    Inherits frmSentakuBase

    Shared _instance As frmSenCheck  'シングルトン

    Public Shared ReadOnly Property Instance() As frmSenCheck
        Get
            ' A disposed form cannot be shown again, so it is replaced.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSenCheck
            End If
            Return _instance
        End Get
    End Property
    Private Sub frmSenCheck_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
