''' <summary>The libraries and the numbering of their records, through the main window's menus.</summary>
Public Class BibliothequesTests

    ''' <summary>
    ''' Lists the named library's records as "Seq Particularite" strings, sorted by the numeric
    ''' value of Seq. For numbers 1, 2 and 10 this puts "10 C" last, where a text sort would put it
    ''' second.
    ''' </summary>
    Private Shared Function Numeros(accueil As Welvivia.Accueil, bibliotheque As String) As String()
        Return Fiches(accueil, bibliotheque).Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("Seq"))).Select(Function(r) r("Seq").ToString() & " " & CStr(r("Particularite"))).ToArray()
    End Function

    ''' <summary>
    ''' Types into the dialog's input box. The cast makes it usable only on a FenetreBibliotheque or
    ''' a derived form, and the first test relies on NouvelleCollection passing that cast.
    ''' </summary>
    Private Shared Sub Saisir(f As Form, texte As String)
        CType(f, Welvivia.FenetreBibliotheque).TextSaisie.Text = texte
    End Sub

    ''' <summary>
    ''' Picks a library in the dialog's list by its displayed name, through the same cast as Saisir.
    ''' </summary>
    Private Shared Sub Choisir(f As Form, nom As String)
        CType(f, Welvivia.FenetreBibliotheque).ListeBibliotheques.SelectedItem = nom
    End Sub

    <Fact>
    Public Sub UneNouvelleBibliothequeNommeeUneFoisSOuvreEtSeRetrouveAuDemarrage()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' The demo library gets one record first, so reopening it at the end shows
                     ' that its records were kept apart from the new library's.
                     EnregistrerFiches(accueil, "Démo")
                     Dim refus As Integer = 0
                     ' An empty name, then a name already used (in another case), are refused; then "Romans".
                     RepondreAvec(Sub(f)
                                      If TypeOf f Is Welvivia.NouvelleCollection Then
                                          Saisir(f, "") : CType(f, Welvivia.FenetreBibliotheque).ButtonOK.PerformClick()
                                          Saisir(f, "LIVRES DEMO") : CType(f, Welvivia.FenetreBibliotheque).ButtonOK.PerformClick()
                                          Saisir(f, "Romans")
                                      Else
                                          refus += 1
                                      End If
                                  End Sub, DialogResult.OK, DialogResult.OK, DialogResult.OK)
                     ' Creating through the menu must leave the new library current and store it
                     ' under the NCC setting, read back here with GetSetting. It must also show an
                     ' empty grid and a blank detail field.
                     accueil.NouvelleCollectionToolStripMenuItem.PerformClick()
                     Assert.Equal("Romans", accueil.NOM_WELVIVIA_COURANTE)
                     Assert.Equal("Romans", GetSetting("RxField", "ListItem", "NCC", ""))
                     Assert.Equal(0, accueil.MonnaieBindingSource.Count)
                     Assert.Equal("", accueil.TextBoxParticularite.Text)
                     EnregistrerFiches(accueil, "Germinal")
                     ' The first record of a new library is numbered 1, whatever the demo library
                     ' already holds.
                     Assert.Equal({"1 Germinal"}, Numeros(accueil, "Romans"))
                     ' Choosing the lower-case name reopens the demo library, which must show only
                     ' its own record.
                     RepondreAvec(Sub(f) Choisir(f, "livres demo"), DialogResult.OK)
                     accueil.OuvrirUneCollectionToolStripMenuItem.PerformClick()
                     Assert.Equal("livres demo", accueil.NOM_WELVIVIA_COURANTE)
                     Assert.Equal({"Démo"}, accueil.MonnaieBindingSource.List.Cast(Of DataRowView)().Select(Function(r) CStr(r("Particularite"))).ToArray())
                 End Sub)
    End Sub

    <Fact>
    Public Sub RenommerSupprimerEtTransfererEntreBibliotheques()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' Both libraries are created straight through the table adapter with a
                     ' counter of 0, so no dialog has to be answered for them.
                     accueil.SequenceTableAdapter.CreerNewCollection(0, "Romans", "")
                     accueil.SequenceTableAdapter.CreerNewCollection(0, "Vieux", "")
                     EnregistrerFiches(accueil, "A", "B", "C")
                     ' The library is picked and accepted with OK, then the deletion is confirmed
                     ' with Yes.
                     RepondreAvec(Sub(f) Choisir(f, "Vieux"), DialogResult.OK, DialogResult.Yes)
                     accueil.SupprimerUneCollectionToolStripMenuItem.PerformClick()
                     Assert.DoesNotContain("Vieux", Welvivia.FenetreBibliotheque.Bibliotheques())
                     ' B and C go to Romans, where they are numbered after its last number.
                     accueil.SequenceTableAdapter.MettreAJourSequence(5, "Romans")
                     ' Rows 1 and 2 hold B and C in saving order; clearing first leaves exactly
                     ' these two selected.
                     accueil.MonnaieDataGridView.ClearSelection()
                     accueil.MonnaieDataGridView.Rows(1).Selected = True
                     accueil.MonnaieDataGridView.Rows(2).Selected = True
                     RepondreAvec(Sub(f) Choisir(f, "Romans"), DialogResult.OK)
                     accueil.TransfererTSMenu.PerformClick()
                     ' Romans' counter of 5 gives the moved records 6 and 7. The demo library
                     ' keeps A at 1 and its counter at 1, so the records left behind are not
                     ' renumbered, and the status bar total drops to 1.
                     Assert.Equal({"6 B", "7 C"}, Numeros(accueil, "Romans"))
                     Assert.Equal({"1 A"}, Numeros(accueil, "livres demo"))
                     Assert.Equal("1", accueil.ToolStripNbTotal.Text)
                     Assert.Equal(7, accueil.SequenceTableAdapter.MaxSeq("Romans").Value)
                     Assert.Equal(1, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                     ' One dialog both chooses the library and takes its new name; the records and
                     ' the counter must follow that new name.
                     RepondreAvec(Sub(f)
                                      Choisir(f, "livres demo")
                                      Saisir(f, "Mes Livres")
                                  End Sub, DialogResult.OK)
                     accueil.RenommerUneBibliothèqueToolStripMenuItem.PerformClick()
                     Assert.Equal("Mes Livres", accueil.NOM_WELVIVIA_COURANTE)
                     Assert.Equal({"1 A"}, Numeros(accueil, "Mes Livres"))
                     Assert.Equal(1, accueil.SequenceTableAdapter.MaxSeq("Mes Livres").Value)
                 End Sub)
    End Sub

    <Fact>
    Public Sub RenumeroterUneFicheRefuseUnNumeroPrisPuisToutRenumeroter()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "A", "B", "C")
                     ' Record 3 is C, the record the dialog then renumbers.
                     accueil.NaviguerVersFiche(3)
                     RepondreAvec(Sub(f)
                                      ' The number 1 is held by A, so this first OK must be
                                      ' refused before 10 is typed. Two OK answers are supplied
                                      ' for the exchange.
                                      Saisir(f, "1") : CType(f, Welvivia.FenetreBibliotheque).ButtonOK.PerformClick()
                                      Saisir(f, "10")
                                  End Sub, DialogResult.OK, DialogResult.OK)
                     accueil.DeplacerTSMenu.PerformClick()
                     ' Renumbering to 10 leaves a gap and raises the library's counter to the
                     ' highest number, 10.
                     Assert.Equal({"1 A", "2 B", "10 C"}, Numeros(accueil, "livres demo"))
                     Assert.Equal(10, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                     ' No input is needed; the renumbering only has to be confirmed.
                     RepondreAvec(Nothing, DialogResult.OK)
                     accueil.ToutRenuméroterToolStripMenuItem1.PerformClick()
                     ' Renumbering keeps the current order and closes the gap: 1, 2, 10 become 1,
                     ' 2, 3, and the counter drops to 3.
                     Assert.Equal({"1 A", "2 B", "3 C"}, Numeros(accueil, "livres demo"))
                     Assert.Equal(3, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                 End Sub)
    End Sub
End Class
