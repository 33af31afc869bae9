Imports System.IO

''' <summary>The care of the database: back up, restore, compact.</summary>
Public Class EntretienTests

    ''' <summary>
    ''' Backs up, deletes the only record, then restores the backup file. The record must come back,
    ''' so the restore has to bring the deleted row back into the window's data.
    ''' </summary>
    <Fact>
    Public Sub UneSauvegardeRestaureeRameneUneFicheSupprimee()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "Germinal")
                     ' The answers are set before the menu click that opens the backup window. In
                     ' that window the save button is pressed, and Cancel and OK answer the
                     ' windows that follow.
                     RepondreAvec(Sub(f) CType(f, Welvivia.Sauvegarde).ButtonSauvegarder.PerformClick(), DialogResult.Cancel, DialogResult.OK)
                     accueil.SQLQueryToolStripMenuItem.PerformClick()
                     ' Exactly one file matching the pattern must be in the backups folder. Its
                     ' path is kept for the restore below.
                     Dim copies = Directory.GetFiles(Path.Combine(DossierDonnees, "Sauvegardes"), "DataBooksDB_*.mdb")
                     Assert.Single(copies)
                     ' Putting the current cell on row 0 makes that record current, so the delete
                     ' acts on it. The Yes answer is set before the delete click that asks for it.
                     accueil.MonnaieDataGridView.CurrentCell = accueil.MonnaieDataGridView.Rows(0).Cells("Titre")
                     Repondre(DialogResult.Yes)
                     accueil.BindingNavigatorDeleteItem.PerformClick()
                     Assert.Empty(Fiches(accueil, "livres demo").Rows)
                     Welvivia.Sauvegarde.Restaurer(copies(0))
                     Assert.Equal("Germinal", Fiches(accueil, "livres demo").Rows(0)("Particularite"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Compacts while the main window is shown modally. Afterwards no progress window may be open,
    ''' the flag must be set, the temporary compacted file must be gone and both records must
    ''' remain.
    ''' </summary>
    <Fact>
    Public Sub LeCompactageGardeLesFichesEtFermeSaFenetreDeProgression()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "A", "B")
                     ' The main window shown as the program shows it, with ShowDialog.
                     accueil.Hide()
                     ' Starts at -1, so a handler that never ran cannot pass the check for zero.
                     ' ShowDialog blocks until the form closes, so the checks run from a timer
                     ' tick inside its message loop.
                     Dim progressions As Integer = -1
                     Dim minuterie As New System.Windows.Forms.Timer() With {.Interval = 500}
                     AddHandler minuterie.Tick, Sub()
                                                    ' Stopped first so the handler runs only once.
                                                    ' Setting DialogResult to Cancel at the end closes
                                                    ' the modal main window and lets ShowDialog return.
                                                    minuterie.Stop()
                                                    accueil.Compacter_la_Base(True, False)
                                                    Attendre()
                                                    progressions = Application.OpenForms.OfType(Of Welvivia.ReparationEnCours)().Count()
                                                    accueil.DialogResult = DialogResult.Cancel
                                                End Sub
                     minuterie.Start()
                     accueil.ShowDialog()
                     Assert.Equal(0, progressions)
                     Assert.True(accueil.DEJA_COMPACTEE)
                     Assert.False(File.Exists(Path.Combine(DossierDonnees, "Data", "DataBooksDB_COMPACTEE.mdb")))
                     Assert.Equal(2, Fiches(accueil, "livres demo").Rows.Count)
                 End Sub)
    End Sub
End Class
