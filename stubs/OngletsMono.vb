' Stand-in for a gap of Mono's TabControl: a tab chosen while its window is hidden (Options and
' Sauvegarde, opened again from a menu that chooses the tab) leaves the previous page shown over the
' chosen one. Once the window shows, only the chosen page is, set through Control since
' TabPage.Visible does nothing.
Friend Module OngletsMono
    Friend Sub MontrerOngletChoisi(onglets As TabControl)
        For Each page As Control In onglets.TabPages
            page.Visible = page Is onglets.SelectedTab
        Next
    End Sub
End Module
