''' <summary>The searches of the main window: simple, multi-criteria, re-applied, show all.</summary>
Public Class RechercheTests

    ''' <summary>A library of four books made through the main window: title, author, owned, read; every other criterion filled.</summary>
    Private Shared Function Bibliotheque() As Welvivia.Accueil
        Dim accueil = Demarrer()
        ' Each array holds the title, the author, the owned flag and the read flag, with "1" or
        ' "0". Germinal is owned and read, Nana is neither, Salammbô is only owned and Dune is
        ' only read.
        For Each livre In {({"Germinal", "Zola", "1", "1"}), ({"Nana", "Zola", "0", "0"}), ({"Salammbô", "Flaubert", "1", "0"}), ({"Dune", "Herbert", "0", "1"})}
            accueil.NouvelEnregistrement()
            accueil.TextBoxParticularite.Text = livre(0)
            accueil.PaysComboBox.Text = livre(1)
            ' The comparison yields a Boolean, so "1" checks the box and "0" clears it.
            accueil.CheckBoxPossession.Checked = livre(2) = "1"
            accueil.CheckBoxPercee.Checked = livre(3) = "1"
            accueil.MatièreComboBox.Text = "Roman"
            accueil.CouleurComboBox.Text = "Bon"
            accueil.ComboBoxCategorie.Text = "Folio"
            accueil.txtboxNbTirages.Text = "classique"
            accueil.txtBoxPosition.Text = "1880"
            accueil.SaveEnregistrement()
        Next
        ' Shows every record after the saves, so each test starts from all four in the binding
        ' source.
        accueil.AfficherTout()
        Return accueil
    End Function

    Private Shared Function Titres(accueil As Welvivia.Accueil) As String()
        ' Sorts the titles of the rows now in the binding source, so the assertions do not depend
        ' on grid order.
        Return accueil.MonnaieBindingSource.List.Cast(Of DataRowView)().Select(Function(r) CStr(r("Particularite"))).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub LaRechercheSimpleParAuteurAccepteLeJokerEtSeReapplique()
        SurFilUI(Sub()
                     Dim accueil = Bibliotheque()
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.FiltreSimples)
                                      recherche.ComboChamp.SelectedItem = "Auteur"
                                      ' The lowercase "zo%" matches "Zola", so the pattern acts as
                                      ' a prefix with a wildcard and is matched without regard to
                                      ' case.
                                      recherche.ComboValeur.Text = "zo%"
                                  End Sub, DialogResult.OK)
                     accueil.ParChampsToolStripMenuItem.PerformClick()
                     Assert.Equal({"Germinal", "Nana"}, Titres(accueil))
                     Assert.Equal("simple", accueil.DERNIERE_RECHERCHE)
                     Assert.Equal("2", accueil.ToolStripNbTotal.Text)
                     accueil.AfficherToutToolStripMenuItem.PerformClick()
                     Assert.Equal(4, Titres(accueil).Length)
                     Assert.Equal("4", accueil.ToolStripNbTotal.Text)
                     ' Reapplying uses the stored "simple" search and gives the same two titles
                     ' again.
                     accueil.RéappliquerDerniereRechercheToolStripMenuItem.PerformClick()
                     Assert.Equal({"Germinal", "Nana"}, Titres(accueil))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LaRechercheSimpleSurUnChampOuiNon()
        SurFilUI(Sub()
                     Dim accueil = Bibliotheque()
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.FiltreSimples)
                                      recherche.ComboChamp.SelectedItem = "Possession"
                                      ' "Non" on Possession keeps the two books flagged "0": Dune
                                      ' and Nana.
                                      recherche.ComboValeur.SelectedItem = "Non"
                                  End Sub, DialogResult.OK)
                     accueil.ParChampsToolStripMenuItem.PerformClick()
                     Assert.Equal({"Dune", "Nana"}, Titres(accueil))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LaRechercheMulticritereCombineOuiNonEtCriteresVides()
        SurFilUI(Sub()
                     Dim accueil = Bibliotheque()
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.Filtres)
                                      ' Only Possession is set, and the empty criteria filter
                                      ' nothing, which leaves Germinal and Salammbô.
                                      recherche.ComboPossession.SelectedItem = "Oui"
                                  End Sub, DialogResult.OK)
                     accueil.FiltresCumulatifsToolStripMenuItem.PerformClick()
                     Assert.Equal({"Germinal", "Salammbô"}, Titres(accueil))
                     Assert.Equal("multi", accueil.DERNIERE_RECHERCHE)
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.Filtres)
                                      ' The Zola books are Germinal, which is read, and Nana,
                                      ' which is not, so "ZOLA" with Lu "Non" leaves Nana.
                                      recherche.ComboAuteur.Text = "ZOLA"
                                      recherche.ComboPossession.SelectedItem = "Indifférent"
                                      recherche.ComboLu.SelectedItem = "Non"
                                  End Sub, DialogResult.OK)
                     accueil.FiltresCumulatifsToolStripMenuItem.PerformClick()
                     Assert.Equal({"Nana"}, Titres(accueil))
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.Filtres)
                                      ' Possession is not reset here, yet 4 results come back. The
                                      ' window therefore keeps the "Indifférent" chosen on the
                                      ' previous opening.
                                      recherche.ComboAuteur.Text = ""
                                      recherche.ComboLu.SelectedItem = "Indifférent"
                                  End Sub, DialogResult.OK)
                     accueil.FiltresCumulatifsToolStripMenuItem.PerformClick()
                     Assert.Equal(4, Titres(accueil).Length)
                 End Sub)
    End Sub
    <Fact>
    Public Sub UneFicheDupliqueeSeTrouveParLaRechercheMulticritere()
        SurFilUI(Sub()
                     Dim accueil = Bibliotheque()
                     ' Makes row 0 current; the later check on Germinal's copies shows that this
                     ' row is Germinal.
                     accueil.MonnaieDataGridView.CurrentCell = accueil.MonnaieDataGridView.Rows(0).Cells("Titre")
                     ' An owned book with 3 copies, where the default quantity is 1: its copy has 3 too.
                     accueil.QuantitéTextBox.Text = "3"
                     accueil.SaveEnregistrement()
                     ' Yes confirms the copy and OK closes the message that follows.
                     Repondre(DialogResult.Yes, DialogResult.OK)
                     accueil.DupliquerTSMenu.PerformClick()
                     RepondreAvec(Sub(f) CType(f, Welvivia.Filtres).ComboAuteur.Text = "", DialogResult.OK)
                     accueil.FiltresCumulatifsToolStripMenuItem.PerformClick()
                     ' The 4 books plus the copy give 5 once the Auteur criterion is cleared.
                     Assert.Equal(5, Titres(accueil).Length)
                     Assert.Equal({"3", "3"}, accueil.MonnaieBindingSource.List.Cast(Of DataRowView)().Where(Function(r) CStr(r("Particularite")) = "Germinal").Select(Function(r) CStr(r("Qtite"))).ToArray())
                     ' A copy that the database refuses is not announced as made.
                     RefuserLesEcritures(accueil, "INSERT")
                     Repondre(DialogResult.Yes, DialogResult.OK)
                     accueil.DupliquerTSMenu.PerformClick()
                     Attendre()
                     ' The last window answered is titled "Erreur", so the refused copy was
                     ' reported as an error.
                     Assert.Equal("Erreur", TitresRepondus().Last())
                 End Sub)
    End Sub
End Class
