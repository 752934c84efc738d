''' <summary>
''' The small window whose caption tells how far the print has come.
''' </summary>
Public Class frmProgresso
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Size = New Drawing.Size(420, 60)
        StartPosition = FormStartPosition.CenterScreen
        Text = "Stampa in corso, attendere..."
    End Sub

End Class
