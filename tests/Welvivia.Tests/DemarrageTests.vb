Imports System.IO

Public Class DemarrageTests

    <Fact>
    Public Sub LeDemarrageCopieLaBaseEtOuvreLaBibliothequeDemo()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Assert.True(File.Exists(Path.Combine(DossierDonnees, "Data", "DataBooksDB.mdb")))
                     Assert.Equal("livres demo", accueil.NOM_WELVIVIA_COURANTE)
                     Assert.Equal("livres demo", accueil.TextBoxWelviviaCourante.Text)
                     Dim sequence = accueil.MonnaieDBDataSet.Sequence.Select("COL_TYPE = 'livres demo'")
                     Assert.Single(sequence)
                     Assert.Equal(0, sequence(0)("Seq"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub UneFicheEnregistreeParLaFenetreSeRelit()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.NouvelEnregistrement()
                     accueil.TextBoxParticularite.Focus()
                     accueil.TextBoxParticularite.Text = "Le Rouge et le Noir"
                     accueil.SaveEnregistrement()
                     Dim lues = Fiches(accueil, "LIVRES DEMO")
                     Assert.Single(lues.Rows)
                     Assert.Equal("Le Rouge et le Noir", lues.Rows(0)("Particularite"))
                     Assert.Equal(1, lues.Rows(0)("Seq"))
                     Assert.Equal("livres demo", lues.Rows(0)("COL_TYPE"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LePremierDemarrageDemandeUneBibliothequeLeSuivantRendLaGrilleEtLesTotaux()
        SurFilUI(Sub()
                     RepondreAvec(Sub(f) CType(f, Welvivia.NouvelleCollection).TextSaisie.Text = "Romans", DialogResult.OK)
                     Dim accueil = Demarrer(premiereActivation:=True)
                     Assert.Equal("Romans", accueil.NOM_WELVIVIA_COURANTE)
                     EnregistrerFiches(accueil, "Nana", "Dune")
                     accueil.MonnaieDataGridView.Columns(1).Width = 222
                     RepondreAvec(Sub(f) CType(f, Welvivia.Options).ChampsAffiches(1).Checked = False, DialogResult.OK)
                     accueil.PersonnaliserToolStripMenuItem.PerformClick()
                 End Sub)
        SurFilUI(Sub()
                     Dim accueil = Relancer()
                     Assert.Equal("Romans", accueil.NOM_WELVIVIA_COURANTE)
                     Assert.Equal("2", accueil.ToolStripNbTotal.Text)
                     Assert.Equal(222, accueil.MonnaieDataGridView.Columns(1).Width)
                     Assert.False(accueil.PaysComboBox.Visible)
                 End Sub)
    End Sub
    <Fact>
    Public Sub UnEnteteDeposeSurUnAutrePrendSaPlaceEtLOrdreRevientAuDemarrage()
        Dim attendu As String() = Nothing
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "Nana", "Dune")
                     Dim grille = accueil.MonnaieDataGridView
                     Dim avant = Ordre(grille)
                     ' The Genre header pressed, then released over the Auteur header.
                     For Each geste In {("OnMouseDown", grille.Columns("Genre")), ("OnMouseUp", grille.Columns("Auteur"))}
                         Dim entete = grille.GetCellDisplayRectangle(geste.Item2.Index, -1, False)
                         GetType(DataGridView).GetMethod(geste.Item1, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grille, {New MouseEventArgs(MouseButtons.Left, 1, entete.X + 10, entete.Y + 5, 0)})
                     Next
                     attendu = Ordre(grille)
                     Dim auteur As Integer = Array.IndexOf(avant, "Auteur")
                     Assert.Equal("Genre", attendu(auteur))
                     Assert.Equal("Auteur", attendu(auteur + 1))
                     Assert.Equal(avant.Where(Function(n) n <> "Genre").ToArray(), attendu.Where(Function(n) n <> "Genre").ToArray())
                 End Sub)
        SurFilUI(Sub() Assert.Equal(attendu, Ordre(Relancer().MonnaieDataGridView)))
    End Sub

    Private Shared Function Ordre(grille As DataGridView) As String()
        Return grille.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name).ToArray()
    End Function
End Class
