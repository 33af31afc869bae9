''' <summary>
''' Numbers the library's records 1 to n in their number order. Each record renumbered is marked
''' (Num1), so that a number given cannot be taken again for a record not yet renumbered.
''' </summary>
Public Class Renumerotation
    Inherits FenetreBibliotheque

    Public Sub New()
        MyBase.New("Tout renuméroter", False, Nothing)
        Controls.Add(New Label() With {.Text = "Renuméroter toutes les fiches de la bibliothèque de 1 à n ?", .Bounds = New Rectangle(12, 12, 316, 20)})
        ClientSize = New Size(340, 80)
        ButtonOK.Top = 44
        ButtonAnnuler.Top = 44
    End Sub

    Protected Overrides Function Valider() As Boolean
        Dim bibliotheque As String = Accueil.NOM_WELVIVIA_COURANTE
        Accueil.SaveEnregistrement()
        Dim fiches As New MonnaieDBDataSet.MonnaieDataTable()
        Accueil.MonnaieTableAdapter.FillByCOLLECTYPETriSeq(fiches, bibliotheque)
        Accueil.MonnaieTableAdapter.EffacerMarques(bibliotheque)
        Dim numero As Integer = 0
        For Each fiche As DataRow In fiches.Rows
            If TypeOf fiche("Seq") Is DBNull Then Continue For
            numero += 1
            Accueil.MonnaieTableAdapter.RenumeroterFicheNonMarquee(numero, bibliotheque, CInt(fiche("Seq")), Convert.ToString(fiche("Particularite")), bibliotheque)
        Next
        Accueil.SequenceTableAdapter.MettreAJourSequence(numero, bibliotheque)
        Accueil.AfficherTout(False)
        Return True
    End Function
End Class
