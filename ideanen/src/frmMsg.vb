''' <summary>
''' A form with no code of its own; fmdiSt shows it while a file is read.
''' </summary>
Public Class frmMsg
End Class
