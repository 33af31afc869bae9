''' <summary>The six reference-list windows, through the main window's menus and buttons.</summary>
Public Class ListesTests

    ''' <summary>
    ''' Reads the list box back as plain strings in its displayed order, so an assertion can compare
    ''' the whole list at once; every item must be a String or Cast throws.
    ''' </summary>
    Private Shared Function Valeurs(fenetre As Welvivia.FenetreListe) As String()
        Return fenetre.ListeValeurs.Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub UnAuteurAjouteEntreDansLaListeUneSeuleFois()
        ' SurFilUI runs the body on its own STA thread, and Demarrer first deletes the data folder
        ' and the RxField settings, so the list starts empty.
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim vues As New List(Of String())
                     ' The list window takes the first answer, Cancel, after avant has filled it.
                     ' The OK goes to a modal window that avant itself opens: avant runs outside
                     ' the timer's tick, so a later tick answers that window while avant waits.
                     RepondreAvec(Sub(f)
                                      Dim liste = CType(f, Welvivia.FenetreListe)
                                      liste.TextNouvelle.Text = "Hugo"
                                      liste.ButtonAjouter.PerformClick()
                                      ' "hugo" differs from "Hugo" only in case. The expected
                                      ' {"Balzac", "Hugo"} shows that this add is refused as a
                                      ' duplicate and that the list is kept sorted.
                                      liste.TextNouvelle.Text = "hugo"
                                      liste.ButtonAjouter.PerformClick()
                                      liste.TextNouvelle.Text = "Balzac"
                                      liste.ButtonAjouter.PerformClick()
                                      ' The snapshot is taken inside avant, before Cancel closes
                                      ' the window. vues.Single() then also proves that the list
                                      ' window opened exactly once.
                                      vues.Add(Valeurs(liste))
                                  End Sub, DialogResult.Cancel, DialogResult.OK)
                     ' The click returns only once the list window is closed, because its modal
                     ' loop is what runs the answering timer.
                     accueil.PaysToolStripMenuItem1.PerformClick()
                     Assert.Equal({"Balzac", "Hugo"}, vues.Single())
                     ' Cancel does not undo the adds: the reload flag is set, and the Pays table
                     ' holds 2 rows, one for each distinct name.
                     Assert.True(accueil.RECHARGER_PAYS)
                     Assert.Equal(2, accueil.MonnaieDBDataSet.Pays.Rows.Count)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnAuteurSupprimeQuitteLaBoiteDesAuteursQuandLaListeSeFerme()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' There is a single answer, because adding and then removing an unused name
                     ' opens no other modal window. An unanswered one would block the thread until
                     ' SurFilUI's 90-second timeout.
                     RepondreAvec(Sub(f)
                                      Dim liste = CType(f, Welvivia.FenetreListe)
                                      liste.TextNouvelle.Text = "Hugo"
                                      liste.ButtonAjouter.PerformClick()
                                      liste.ListeValeurs.SelectedItem = "Hugo"
                                      liste.ButtonSupprimer.PerformClick()
                                  End Sub, DialogResult.Cancel)
                     accueil.PaysToolStripMenuItem1.PerformClick()
                     ' Runs the message loop for 300 ms so that the work done on closing the list
                     ' is processed before the checks.
                     Attendre()
                     ' The add and the delete cancel out: no row is left and the reload flag stays
                     ' False.
                     Assert.Empty(accueil.MonnaieDBDataSet.Pays.Rows)
                     Assert.False(accueil.RECHARGER_PAYS)
                 End Sub)
    End Sub

    <Fact>
    Public Sub AjouterUnAuteurALaListeLaisseLaFicheAfficheeTelleQuelle()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' Saves a record whose PaysComboBox holds "Victor Hugo", in the library that
                     ' Fiches reads below as "livres demo".
                     accueil.NouvelEnregistrement()
                     accueil.TextBoxParticularite.Text = "Les Misérables"
                     accueil.PaysComboBox.Text = "Victor Hugo"
                     accueil.SaveEnregistrement()
                     RepondreAvec(Sub(f)
                                      Dim liste = CType(f, Welvivia.FenetreListe)
                                      liste.TextNouvelle.Text = "Albert Camus"
                                      liste.ButtonAjouter.PerformClick()
                                  End Sub, DialogResult.Cancel)
                     accueil.PaysToolStripMenuItem1.PerformClick()
                     Attendre()
                     ' Reloading the list after the add must not replace the text shown on the
                     ' open record.
                     Assert.Equal("Victor Hugo", accueil.PaysComboBox.Text)
                     accueil.SaveEnregistrement()
                     ' Fiches reads through a new adapter on CNXSTRING, so this checks the stored
                     ' value and not the window.
                     Assert.Equal("Victor Hugo", Fiches(accueil, "livres demo").Rows(0)("Pays"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnGenreInutiliseSeSupprimeUnGenreUtiliseReste()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.NouvelEnregistrement()
                     accueil.TextBoxParticularite.Text = "Dune"
                     ' The saved record "Dune" now uses "Science-fiction"; "Policier", added
                     ' below, is used by no record.
                     accueil.MatièreComboBox.Text = "Science-fiction"
                     accueil.SaveEnregistrement()
                     Dim vues As New List(Of String())
                     RepondreAvec(Sub(f)
                                      Dim liste = CType(f, Welvivia.FenetreListe)
                                      liste.TextNouvelle.Text = "Policier"
                                      liste.ButtonAjouter.PerformClick()
                                      liste.ListeValeurs.SelectedItem = "Policier"
                                      liste.ButtonSupprimer.PerformClick()
                                      ' This delete is refused because "Dune" uses the value. The
                                      ' queued OK answers the modal window that the refusal opens,
                                      ' and the expected list {"Science-fiction"} shows that only
                                      ' "Policier" went.
                                      liste.ListeValeurs.SelectedItem = "Science-fiction"
                                      liste.ButtonSupprimer.PerformClick()
                                      vues.Add(Valeurs(liste))
                                  End Sub, DialogResult.Cancel, DialogResult.OK)
                     accueil.Button12.PerformClick()
                     Assert.Equal({"Science-fiction"}, vues.Single())
                     Assert.True(accueil.RECHARGER_MATIERE)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnEmprunteurNommeParUneFicheResteLesAutresSeSupprime()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.NouvelEnregistrement()
                     accueil.TextBoxParticularite.Text = "Prêté"
                     ' "Paul" is named by the saved record; "Jeanne", added below, is not.
                     accueil.DevisesComboBox.Text = "Paul"
                     accueil.SaveEnregistrement()
                     Dim vues As New List(Of String())
                     RepondreAvec(Sub(f)
                                      Dim liste = CType(f, Welvivia.FenetreListe)
                                      liste.TextNouvelle.Text = "Jeanne"
                                      liste.ButtonAjouter.PerformClick()
                                      ' Same pattern as the Matière list. Deleting "Paul" opens
                                      ' the window that OK answers, and "Jeanne" is removed,
                                      ' leaving {"Paul"}.
                                      liste.ListeValeurs.SelectedItem = "Paul"
                                      liste.ButtonSupprimer.PerformClick()
                                      liste.ListeValeurs.SelectedItem = "Jeanne"
                                      liste.ButtonSupprimer.PerformClick()
                                      vues.Add(Valeurs(liste))
                                  End Sub, DialogResult.Cancel, DialogResult.OK)
                     accueil.Button2.PerformClick()
                     Assert.Equal({"Paul"}, vues.Single())
                     Assert.True(accueil.RECHARGER_DEVISE)
                 End Sub)
    End Sub
End Class
