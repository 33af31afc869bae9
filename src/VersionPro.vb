''' <summary>
''' The offer of the Pro edition and a button that opens the publisher's site. Nothing here changes
''' the licence.
''' </summary>
Public Class VersionPro
    Inherits FenetreEditeur

    Public Sub New()
        MyBase.New("Essayer l'édition Pro", "Voir l'édition Pro sur le site")
        LabelMessage.Text = "L'édition Pro de Mes Livres est présentée sur le site de l'éditeur, où elle peut être essayée et commandée."
    End Sub
End Class
