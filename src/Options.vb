''' <summary>
''' The options, one tab each: fields shown, settings, default values, custom labels, theme.
''' </summary>
Public Class Options
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl

    Public Sub New()
        TabControl1 = New TabControl() With {.Dock = DockStyle.Fill}
        For Each titre As String In {"Champs affichés", "Paramètres", "Valeurs par défaut", "Libellés personnalisés", "Thèmes / Couleurs"}
            TabControl1.TabPages.Add(titre)
        Next
        Controls.Add(TabControl1)
    End Sub
End Class
