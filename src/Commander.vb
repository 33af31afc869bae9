''' <summary>
''' The offer of the full edition, which the evaluation limit and the menu show: what it gives and a
''' button that opens the publisher's site to order. Nothing here changes the licence.
''' </summary>
Public Class Commander
    Inherits FenetreEditeur

    Public Sub New()
        MyBase.New("Commander la version complète", "Commander sur le site")
        LabelMessage.Text = "La version d'évaluation est limitée en nombre de fiches." & vbCrLf & vbCrLf &
            "La version complète n'a pas de limite de fiches. Elle se commande sur le site de l'éditeur ; " &
            "le code de déverrouillage reçu se saisit ensuite par le menu Déverrouillage."
    End Sub
End Class
