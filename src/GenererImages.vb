Imports System.IO

''' <summary>
''' Writes the cover of each record of the grid to a folder the user picks: one image file per
''' record that has a cover, named by its number.
''' </summary>
Public Class GenererImages
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the target folder, typed in or chosen through ButtonParcourir.
    ''' </summary>
    Friend WithEvents TextDossier As TextBox
    Friend WithEvents ButtonParcourir As Button
    Friend WithEvents ButtonGenerer As Button

    Public Sub New()
        Text = "Générer les fichiers image"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(460, 110)
        Controls.Add(New Label() With {.Text = "Dossier des images :", .Bounds = New Rectangle(12, 12, 420, 20)})
        TextDossier = New TextBox() With {.Bounds = New Rectangle(12, 36, 330, 22)}
        ButtonParcourir = New Button() With {.Text = "Parcourir...", .Bounds = New Rectangle(348, 34, 100, 26)}
        ButtonGenerer = New Button() With {.Text = "Générer", .Bounds = New Rectangle(348, 72, 100, 28)}
        Controls.AddRange(New Control() {TextDossier, ButtonParcourir, ButtonGenerer})
    End Sub

    Private Sub ButtonParcourir_Click(sender As Object, e As EventArgs) Handles ButtonParcourir.Click
        ' The picker opens on the typed path. The text changes only on OK, so Cancel keeps the
        ' typed folder.
        Using choix As New FolderBrowserDialog() With {.SelectedPath = TextDossier.Text}
            If choix.ShowDialog() = DialogResult.OK Then TextDossier.Text = choix.SelectedPath
        End Using
    End Sub

    ''' <summary>Writes the covers of the grid's records to the folder; how many were written.</summary>
    Friend Shared Function Generer(dossier As String) As Integer
        ' Creates the folder and any missing parents. An existing folder is used as it is.
        Directory.CreateDirectory(dossier)
        Dim nombre As Integer = 0
        ' Walks the rows the main window's binding source currently lists, each as a DataRowView.
        For Each fiche As DataRowView In My.Forms.Accueil.MonnaieBindingSource.List
            ' A record without a Seq, or whose Avers is not a byte array (for example DBNull), is
            ' skipped and not counted.
            If TypeOf fiche("Seq") Is DBNull OrElse Not TypeOf fiche("Avers") Is Byte() Then Continue For
            ' The stored bytes are decoded and re-encoded as JPEG, and the stream and image are
            ' disposed after each file. Example: Seq 42 gives "42.jpg" in the folder.
            Using flux As New MemoryStream(CType(fiche("Avers"), Byte())), image As Image = Image.FromStream(flux)
                image.Save(Path.Combine(dossier, CInt(fiche("Seq")).ToString() & ".jpg"), Imaging.ImageFormat.Jpeg)
            End Using
            ' Counts only the records whose image was saved.
            nombre += 1
        Next
        Return nombre
    End Function

    Private Sub ButtonGenerer_Click(sender As Object, e As EventArgs) Handles ButtonGenerer.Click
        ' A blank path does nothing and the window stays open.
        If Trim(TextDossier.Text) = "" Then Exit Sub
        ' Reports the count and the folder, then closes the window.
        MsgBox(Generer(TextDossier.Text) & " fichiers image créés dans " & TextDossier.Text, MsgBoxStyle.Information, Text)
        Close()
    End Sub
End Class
