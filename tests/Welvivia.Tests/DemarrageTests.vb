Imports System.IO

''' <summary>
''' Checks what starting the application produces, and the state a restart through Relancer must
''' bring back. That state covers the current library, column widths and order, hidden fields and
''' record order.
''' </summary>
Public Class DemarrageTests

    <Fact>
    Public Sub LeDemarrageCopieLaBaseEtOuvreLaBibliothequeDemo()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' The first start must copy the Access database under the data folder's Data
                     ' subfolder and open the demo library. That library has a single counter row
                     ' at 0 before any record exists.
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
                     ' Fetching with the upper-case name must still find the row stored as "livres
                     ' demo", and the first record is numbered 1.
                     Dim lues = Fiches(accueil, "LIVRES DEMO")
                     Assert.Single(lues.Rows)
                     Assert.Equal("Le Rouge et le Noir", lues.Rows(0)("Particularite"))
                     Assert.Equal(1, lues.Rows(0)("Seq"))
                     Assert.Equal("livres demo", lues.Rows(0)("COL_TYPE"))
                     ' A save that the database refuses says so.
                     RefuserLesEcritures(accueil, "UPDATE")
                     accueil.TextBoxParticularite.Text = "Le Rouge et le Noir, relu"
                     ' One answer is queued for the error box the refused update should raise.
                     ' Exactly one answered box, titled Erreur, is then expected, and the stored
                     ' title must be unchanged.
                     Repondre(DialogResult.OK)
                     accueil.SaveEnregistrement()
                     Attendre()
                     Assert.Equal({"Erreur"}, TitresRepondus())
                     Assert.Equal("Le Rouge et le Noir", Fiches(accueil, "livres demo").Rows(0)("Particularite"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LePremierDemarrageDemandeUneBibliothequeLeSuivantRendLaGrilleEtLesTotaux()
        SurFilUI(Sub()
                     ' The dialog answer is set up before Demarrer, because the first activation
                     ' asks for a library name while starting.
                     RepondreAvec(Sub(f) CType(f, Welvivia.NouvelleCollection).TextSaisie.Text = "Romans", DialogResult.OK)
                     Dim accueil = Demarrer(premiereActivation:=True)
                     Assert.Equal("Romans", accueil.NOM_WELVIVIA_COURANTE)
                     EnregistrerFiches(accueil, "Nana", "Dune")
                     ' A column width and a hidden second field are set in this first session, to
                     ' be checked after the restart below.
                     accueil.MonnaieDataGridView.Columns(1).Width = 222
                     ' Unchecking the second field in Options is expected to hide PaysComboBox, as
                     ' the second session asserts.
                     RepondreAvec(Sub(f) CType(f, Welvivia.Options).ChampsAffiches(1).Checked = False, DialogResult.OK)
                     accueil.PersonnaliserToolStripMenuItem.PerformClick()
                 End Sub)
        SurFilUI(Sub()
                     ' A restart on a fresh UI run must restore the library, the record total of
                     ' 2, the width of 222 and the hidden field.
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
                     ' Genre dropped on Auteur (to the left), then Titre on Prix (to the right): each takes
                     ' the target's place, the others keeping their order. Collection dropped on Num, the
                     ' frozen column, moves nothing.
                     For Each depot In {("Genre", "Auteur"), ("Titre", "Prix"), ("Collection", "Num")}
                         ' The expected order removes the dragged column and inserts it at the
                         ' target's index in the original order. With an order of Num, Titre,
                         ' Auteur, Prix, dropping Titre (1) on Prix (3) gives Num, Auteur, Prix,
                         ' then Titre at 3, so it lands right of Prix. When the target is Num, the
                         ' column goes back to its own index, so nothing moves.
                         Dim avant = Ordre(grille).Where(Function(n) n <> depot.Item1).ToList()
                         avant.Insert(Array.IndexOf(Ordre(grille), If(depot.Item2 = "Num", depot.Item1, depot.Item2)), depot.Item1)
                         ' The header pressed, then released over the target's header.
                         For Each geste In {("OnMouseDown", grille.Columns(depot.Item1)), ("OnMouseUp", grille.Columns(depot.Item2))}
                             ' Row index -1 gives the column's header cell; the 10 and 5 pixel
                             ' offsets place the pointer inside it.
                             Dim entete = grille.GetCellDisplayRectangle(geste.Item2.Index, -1, False)
                             ' OnMouseDown and OnMouseUp are protected, so reflection calls them
                             ' to press on one header and release on the other without a real
                             ' mouse.
                             GetType(DataGridView).GetMethod(geste.Item1, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grille, {New MouseEventArgs(MouseButtons.Left, 1, entete.X + 10, entete.Y + 5, 0)})
                         Next
                         Assert.Equal(avant.ToArray(), Ordre(grille))
                     Next
                     ' The order reached is kept so the second run can compare it after the
                     ' restart.
                     attendu = Ordre(grille)
                 End Sub)
        SurFilUI(Sub() Assert.Equal(attendu, Ordre(Relancer().MonnaieDataGridView)))
    End Sub

    <Fact>
    Public Sub UnDemarrageMontreLesFichesDansLOrdreDesNumeros()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "A", "B", "C")
                     ' The first record renumbered 10: the database holds it first.
                     accueil.NaviguerVersFiche(1)
                     RepondreAvec(Sub(f) CType(f, Welvivia.FenetreBibliotheque).TextSaisie.Text = "10", DialogResult.OK)
                     accueil.DeplacerTSMenu.PerformClick()
                 End Sub)
        SurFilUI(Sub()
                     Dim grille = Relancer().MonnaieDataGridView
                     ' Rows must come back sorted by number, with A's 10 after B's 2 and C's 3,
                     ' not in the order they were saved.
                     Assert.Equal({2, 3, 10}, grille.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("Num").Value)).ToArray())
                 End Sub)
    End Sub

    ''' <summary>
    ''' Only visible columns count, sorted by DisplayIndex, which is their on-screen order rather
    ''' than their order in Columns.
    ''' </summary>
    Private Shared Function Ordre(grille As DataGridView) As String()
        Return grille.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.Name).ToArray()
    End Function
End Class
