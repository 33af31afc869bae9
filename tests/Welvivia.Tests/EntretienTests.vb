Imports System.IO

''' <summary>The care of the database: back up, restore, compact.</summary>
Public Class EntretienTests

    Private Shared Sub Fiche(accueil As Welvivia.Accueil, titre As String)
        accueil.NouvelEnregistrement()
        accueil.TextBoxParticularite.Text = titre
        accueil.SaveEnregistrement()
    End Sub

    <Fact>
    Public Sub UneSauvegardeRestaureeRameneUneFicheSupprimee()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "Germinal")
                     RepondreAvec(Sub(f) CType(f, Welvivia.Sauvegarde).ButtonSauvegarder.PerformClick(), DialogResult.Cancel, DialogResult.OK)
                     accueil.SQLQueryToolStripMenuItem.PerformClick()
                     Dim copies = Directory.GetFiles(Path.Combine(DossierDonnees, "Sauvegardes"), "DataBooksDB_*.mdb")
                     Assert.Single(copies)
                     accueil.MonnaieDataGridView.CurrentCell = accueil.MonnaieDataGridView.Rows(0).Cells("Titre")
                     Repondre(DialogResult.Yes)
                     accueil.BindingNavigatorDeleteItem.PerformClick()
                     Assert.Empty(Fiches(accueil, "livres demo").Rows)
                     Welvivia.Sauvegarde.Restaurer(copies(0))
                     Assert.Equal("Germinal", Fiches(accueil, "livres demo").Rows(0)("Particularite"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LeCompactageGardeLesFiches()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "A") : Fiche(accueil, "B")
                     accueil.Compacter_la_Base(False, False)
                     Assert.True(accueil.DEJA_COMPACTEE)
                     Assert.False(File.Exists(Path.Combine(DossierDonnees, "Data", "DataBooksDB_COMPACTEE.mdb")))
                     Assert.Equal(2, Fiches(accueil, "livres demo").Rows.Count)
                 End Sub)
    End Sub
End Class
