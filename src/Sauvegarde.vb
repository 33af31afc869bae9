''' <summary>
''' Back up the database (tab 0) or restore a backup (tab 1).
''' </summary>
Public Class Sauvegarde
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl

    Public Sub New()
        TabControl1 = New TabControl() With {.Dock = DockStyle.Fill}
        TabControl1.TabPages.Add("Sauvegarder")
        TabControl1.TabPages.Add("Restaurer")
        Controls.Add(TabControl1)
    End Sub
End Class
