Imports System.IO

''' <summary>
''' The records the grid shows: one line each with cover, title and author (ORIGINE_LANCRECAP
''' "Menu_ligne"), or covers only in a mosaic ("Menu_miniature"). The current filter is in the title;
''' ButtonPlus / ButtonMoins make the covers larger or smaller; a click shows the record in the main
''' window.
''' </summary>
Public Class Recap
    Inherits FenetreSecondaireMono

    Friend WithEvents ButtonPlus As Button
    Friend WithEvents ButtonMoins As Button
    Friend WithEvents Vignettes As FlowLayoutPanel
    Friend HauteurCouverture As Integer = 120

    Public Sub New()
        ClientSize = New Size(820, 600)
        StartPosition = FormStartPosition.CenterScreen
        ButtonPlus = New Button() With {.Text = "+", .Bounds = New Rectangle(4, 4, 30, 24)}
        ButtonMoins = New Button() With {.Text = "-", .Bounds = New Rectangle(38, 4, 30, 24)}
        Vignettes = New FlowLayoutPanel() With {.Bounds = New Rectangle(0, 32, 820, 568), .AutoScroll = True,
                                                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Controls.AddRange(New Control() {ButtonPlus, ButtonMoins, Vignettes})
    End Sub

    Private Sub Recap_Activated(sender As Object, e As EventArgs) Handles Me.Activated, Me.Load
        Afficher()
    End Sub

    ' What the covers show: the mode, their size and each record's fields. They are made again only
    ' when it changed, so that the click that activates the window finds the cover it was made on.
    Private _montre As Object()

    ''' <summary>Shows the records of the grid, as a list or a mosaic.</summary>
    Friend Sub Afficher()
        Dim accueil As Accueil = My.Forms.Accueil
        Dim mosaique As Boolean = accueil.ORIGINE_LANCRECAP = "Menu_miniature"
        Text = If(mosaique, "Couvertures - ", "Aperçu des couvertures - ") & accueil.NOM_WELVIVIA_COURANTE &
            If(accueil.CHAMPS_FILTRE_RECAP = "Afficher tout" OrElse accueil.CHAMPS_FILTRE_RECAP = "", "",
               " (" & accueil.CHAMPS_FILTRE_RECAP & " : " & accueil.VALEUR_FILTRE_RECAP & ")")
        Dim montre As Object() = {mosaique, HauteurCouverture}.Concat(accueil.MonnaieBindingSource.List.Cast(Of DataRowView)().SelectMany(
            Function(fiche) {fiche("Seq"), fiche("Particularite"), fiche("Pays"), fiche("Avers")})).ToArray()
        ' A cover read again is another array of the same bytes.
        If Collections.StructuralComparisons.StructuralEqualityComparer.Equals(_montre, montre) Then Return
        _montre = montre
        Vignettes.SuspendLayout()
        For Each ancien As Control In Vignettes.Controls.Cast(Of Control)().ToList()
            ancien.Dispose()
        Next
        Dim largeur As Integer = HauteurCouverture * 3 \ 4
        For Each fiche As DataRowView In accueil.MonnaieBindingSource.List
            If TypeOf fiche("Seq") Is DBNull Then Continue For
            Dim numero As Integer = CInt(fiche("Seq"))
            Dim case_ As New Panel() With {.Size = New Size(If(mosaique, largeur + 6, 760), HauteurCouverture + 6), .Tag = numero}
            Dim couverture As New PictureBox() With {.Bounds = New Rectangle(3, 3, largeur, HauteurCouverture), .SizeMode = PictureBoxSizeMode.Zoom,
                                                     .BorderStyle = BorderStyle.FixedSingle, .Tag = numero}
            If TypeOf fiche("Avers") Is Byte() Then
                Try
                    couverture.Image = Image.FromStream(New MemoryStream(CType(fiche("Avers"), Byte())))
                Catch ex As ArgumentException
                End Try
            End If
            case_.Controls.Add(couverture)
            AddHandler couverture.Click, AddressOf Fiche_Click
            If Not mosaique Then
                Dim legende As New Label() With {.Bounds = New Rectangle(largeur + 12, 3, 740 - largeur, HauteurCouverture), .Tag = numero,
                                                 .Text = Convert.ToString(fiche("Particularite")) & vbCrLf & Convert.ToString(fiche("Pays"))}
                AddHandler legende.Click, AddressOf Fiche_Click
                case_.Controls.Add(legende)
            End If
            AddHandler case_.Click, AddressOf Fiche_Click
            Vignettes.Controls.Add(case_)
        Next
        Vignettes.ResumeLayout()
    End Sub

    Private Sub Fiche_Click(sender As Object, e As EventArgs)
        My.Forms.Accueil.NaviguerVersFiche(CInt(CType(sender, Control).Tag))
        My.Forms.Accueil.BringToFront()
    End Sub

    Private Sub ButtonPlus_Click(sender As Object, e As EventArgs) Handles ButtonPlus.Click
        HauteurCouverture = Math.Min(HauteurCouverture + 40, 480)
        Afficher()
    End Sub

    Private Sub ButtonMoins_Click(sender As Object, e As EventArgs) Handles ButtonMoins.Click
        HauteurCouverture = Math.Max(HauteurCouverture - 40, 40)
        Afficher()
    End Sub
End Class
