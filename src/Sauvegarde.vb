Imports System.IO

''' <summary>
''' Back up the database (tab 0): a dated copy in MesLivres\Sauvegardes, or in a folder the user
''' picks. Restore a backup (tab 1): after a confirmation it takes the place of the database and the
''' program restarts, as the reset does.
''' </summary>
Public Class Sauvegarde
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TextDossier As TextBox
    Friend WithEvents ButtonParcourirDossier As Button
    Friend WithEvents ButtonSauvegarder As Button
    Friend WithEvents ListeSauvegardes As ListBox
    Friend WithEvents ButtonParcourirFichier As Button
    Friend WithEvents ButtonRestaurer As Button

    Public Sub New()
        Text = "Sauvegarde de la base de données"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(460, 300)
        ' Tab 0 backs up and tab 1 restores.
        TabControl1 = New TabControl() With {.Dock = DockStyle.Fill}
        Dim onglet0 As New TabPage("Sauvegarder")
        onglet0.Controls.Add(New Label() With {.Text = "Dossier de la sauvegarde :", .Bounds = New Rectangle(12, 16, 420, 20)})
        TextDossier = New TextBox() With {.Bounds = New Rectangle(12, 40, 330, 22)}
        ButtonParcourirDossier = New Button() With {.Text = "Parcourir...", .Bounds = New Rectangle(348, 38, 90, 26)}
        ButtonSauvegarder = New Button() With {.Text = "Sauvegarder", .Bounds = New Rectangle(318, 220, 120, 30)}
        onglet0.Controls.AddRange(New Control() {TextDossier, ButtonParcourirDossier, ButtonSauvegarder})
        Dim onglet1 As New TabPage("Restaurer")
        onglet1.Controls.Add(New Label() With {.Text = "Sauvegardes :", .Bounds = New Rectangle(12, 8, 420, 20)})
        ListeSauvegardes = New ListBox() With {.Bounds = New Rectangle(12, 30, 426, 180)}
        ButtonParcourirFichier = New Button() With {.Text = "Autre fichier...", .Bounds = New Rectangle(12, 220, 120, 30)}
        ButtonRestaurer = New Button() With {.Text = "Restaurer", .Bounds = New Rectangle(318, 220, 120, 30)}
        onglet1.Controls.AddRange(New Control() {ListeSauvegardes, ButtonParcourirFichier, ButtonRestaurer})
        TabControl1.TabPages.Add(onglet0)
        TabControl1.TabPages.Add(onglet1)
        Controls.Add(TabControl1)
    End Sub

    ''' <summary>
    ''' Folder of DataBooksDB.mdb, the file both Sauvegarder copies from and Restaurer overwrites.
    ''' </summary>
    Friend Shared ReadOnly Property DossierDonnees As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MesLivres", "Data")
        End Get
    End Property

    ''' <summary>
    ''' Default target of a backup and the only folder the restore list is filled from.
    ''' </summary>
    Friend Shared ReadOnly Property DossierSauvegardes As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MesLivres", "Sauvegardes")
        End Get
    End Property

    Private Sub Sauvegarde_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextDossier.Text = DossierSauvegardes
        ListeSauvegardes.Items.Clear()
        If Directory.Exists(DossierSauvegardes) Then
            ' Only .mdb files are listed, and the list stays empty when the folder does not exist.
            ' The stamp runs from year down to second in fixed-width fields, so descending string
            ' order puts the newest backup first.
            ListeSauvegardes.Items.AddRange(Directory.GetFiles(DossierSauvegardes, "*.mdb").OrderByDescending(Function(f) f).ToArray())
        End If
    End Sub

    ''' <summary>Copies the database into the folder under a dated name; the copy's path.</summary>
    Friend Shared Function Sauvegarder(dossier As String) As String
        ' Creates any missing parent folders and does nothing when the folder already exists.
        Directory.CreateDirectory(dossier)
        ' The name is stamped to the second; a second backup within the same second gets the same
        ' name and, with True, overwrites the first.
        Dim copie As String = Path.Combine(dossier, "DataBooksDB_" & Date.Now.ToString("yyyy-MM-dd_HH-mm-ss") & ".mdb")
        File.Copy(Path.Combine(DossierDonnees, "DataBooksDB.mdb"), copie, True)
        Return copie
    End Function

    ''' <summary>Puts the backup in place of the database.</summary>
    Friend Shared Sub Restaurer(copie As String)
        ' Overwrites the database file in place; the open program is restarted by the caller
        ' afterwards.
        File.Copy(copie, Path.Combine(DossierDonnees, "DataBooksDB.mdb"), True)
    End Sub

    Private Sub ButtonParcourirDossier_Click(sender As Object, e As EventArgs) Handles ButtonParcourirDossier.Click
        ' The picker opens at the folder already typed.
        Using choix As New FolderBrowserDialog() With {.SelectedPath = TextDossier.Text}
            If choix.ShowDialog() = DialogResult.OK Then TextDossier.Text = choix.SelectedPath
        End Using
    End Sub

    Private Sub ButtonSauvegarder_Click(sender As Object, e As EventArgs) Handles ButtonSauvegarder.Click
        ' The current record is saved first, so the copy holds its edits.
        My.Forms.Accueil.SaveEnregistrement()
        Try
            ' Sauvegarder runs while the message is built, so the message appears and the window
            ' closes only after the copy succeeded; a failure goes straight to Catch.
            MsgBox("La base de données a été sauvegardée dans" & vbCrLf & Sauvegarder(TextDossier.Text), MsgBoxStyle.Information, Text)
            Close()
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            MsgBox("La sauvegarde a échoué : " & ex.Message, MsgBoxStyle.Critical, Text)
        End Try
    End Sub

    Private Sub ButtonParcourirFichier_Click(sender As Object, e As EventArgs) Handles ButtonParcourirFichier.Click
        Using choix As New OpenFileDialog() With {.Filter = "Base de données (*.mdb)|*.mdb", .InitialDirectory = DossierSauvegardes}
            If choix.ShowDialog() = DialogResult.OK Then
                ' A file picked elsewhere goes to the top of the list and is selected; it is
                ' restored from its own path, not copied first.
                ListeSauvegardes.Items.Insert(0, choix.FileName)
                ListeSauvegardes.SelectedIndex = 0
            End If
        End Using
    End Sub

    Private Sub ButtonRestaurer_Click(sender As Object, e As EventArgs) Handles ButtonRestaurer.Click
        ' Nothing selected means nothing happens, not even the confirmation.
        If ListeSauvegardes.SelectedItem Is Nothing Then Exit Sub
        If MsgBox("La base de données actuelle va être remplacée par la sauvegarde" & vbCrLf & CStr(ListeSauvegardes.SelectedItem) & vbCrLf & vbCrLf &
                  "Continuer ? (Cette opération entraînera le redémarrage du logiciel)", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Text) <> MsgBoxResult.Yes Then Exit Sub
        Dim accueil As Accueil = My.Forms.Accueil
        ' Pending edits are written before the file is replaced.
        accueil.SaveEnregistrement()
        Restaurer(CStr(ListeSauvegardes.SelectedItem))
        MsgBox("La base de données a été restaurée avec succès, l'application va redémarrer.")
        ' As the reset does: a new instance, then this one closes without saving.
        Process.Start(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & My.Application.Info.AssemblyName & ".exe")
        ' RESTAURE_EXIT is set before accueil.Close, so it is already true when the main window
        ' closes.
        accueil.RESTAURE_EXIT = True
        Close()
        accueil.Close()
    End Sub

    Private Sub Onglets_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Each time the window becomes visible, the tab control is passed to
        ' OngletsMono.MontrerOngletChoisi.
        If Visible Then OngletsMono.MontrerOngletChoisi(TabControl1)
    End Sub
End Class
