' Holds event handlers and helpers of the main form for the record grid, the front picture box,
' keystroke filtering on numeric fields and five small lookup tables. The picture box picks its
' size mode again on every repaint, and opening the detailed record first saves the current record
' and reapplies the last search. A menu action overwrites the data file with a template copy and
' starts a new instance of the program. Five functions add a value to a lookup table (Etat, Pays,
' Categorie, Devises, Couleur) only when a LIKE query finds no match, then refill the matching
' typed dataset table. They share the connection string CNXSTRING and the RECHARGER_* flags, and
' four of them report failures through EnvoyerPHP2.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices.Expando
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports Newtonsoft.Json

Partial Public Class Accueil

    ''' <summary>
    ''' Chooses how the front image is drawn. An image larger than the box in either dimension is
    ''' always zoomed to fit. A smaller image is centred at its real size only when
    ''' MODE_AFFICHAGE_IMAGE is "0", and is zoomed otherwise. Any exception, such as when the box
    ''' holds no image, is swallowed and the size mode stays as it was.
    ''' </summary>
    Public Sub definir_size_mode_image()
        Try
            ' Example: an 800x600 image in a 400x300 box is zoomed, while a 200x150 image in the
            ' same box goes to the mode check below.
            If AversPictureBox.Image.Width > AversPictureBox.Width Or AversPictureBox.Image.Height > AversPictureBox.Height Then
                AversPictureBox.SizeMode = PictureBoxSizeMode.Zoom
            Else
                If MODE_AFFICHAGE_IMAGE = "0" Then
                    AversPictureBox.SizeMode = PictureBoxSizeMode.CenterImage
                Else
                    AversPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The size mode is worked out again on every repaint, so a newly loaded image or a resized box
    ''' is handled without a separate call.
    ''' </summary>
    Private Sub AversPictureBox_Paint(sender As Object, e As PaintEventArgs) Handles AversPictureBox.Paint
        definir_size_mode_image()
    End Sub

    Private Sub AversPictureBox_Validated(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click_8(sender As Object, e As EventArgs)

        ' Refills the Monnaie table through the adapter's complex query with fixed arguments and
        ' the name of the current collection.
        MonnaieTableAdapter.FillByRequeteComplexe(Me.MonnaieDBDataSet.Monnaie, "%", CInt("0"), CInt("1"), "%", "%", "%", CInt("0"), CInt("1"), "bb", "aa", NOM_WELVIVIA_COURANTE, CInt("0"), CInt("1"))

    End Sub

    Private Sub MatièreComboBox_ParentChanged(sender As Object, e As EventArgs) Handles MatièreComboBox.ParentChanged

    End Sub

    Private Sub MatièreComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MatièreComboBox.SelectedIndexChanged

    End Sub

    Private Sub txtboxNbTirages_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click_9(sender As Object, e As EventArgs)

        ' Stretches the grid to the form's bottom right corner, keeping 60 pixels below and 20 to
        ' the right. Example: a form 700 high with the grid top at 100 gives a height of 540.
        MonnaieDataGridView.Height = Me.Height - MonnaieDataGridView.Top - 60
        MonnaieDataGridView.Width = Me.Width - MonnaieDataGridView.Left - 20


    End Sub

    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click

        AfficherTout(True)

    End Sub
    ''' <summary>
    ''' Reruns the last search kind recorded in DERNIERE_RECHERCHE. Only "simple" and "multi" are
    ''' handled. Any other value, including an empty one, does nothing, and in that case the current
    ''' record is not saved either.
    ''' </summary>
    Sub reappliquerDerniereRecherche()
        ' On sauvegarde le dernier enregistrement courant avant tout

        Select Case DERNIERE_RECHERCHE
            Case "simple"

                SaveEnregistrement()
                ReappliquerFiltreSimple()

                Exit Select
            Case "multi"

                SaveEnregistrement()
                ReappliquerFiltreMulti()

                Exit Select
        End Select
    End Sub
    ''' <summary>
    ''' Opens the detailed record of the row selected in the grid, after the current record has been
    ''' saved and the last search rerun.
    ''' </summary>
    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        ' afficher fiche detaillée
        Dim num_ok As Integer
        Try
            ' The number is read before the search is reapplied, so it comes from the row selected
            ' at the time of the click. Val turns non-numeric text into 0.
            num_ok = Val(MonnaieDataGridView.CurrentRow.Cells("Num").Value.ToString)
        Catch ex As Exception
            ' With no current row or an empty cell the chain above throws, and -1 is passed on as
            ' the "no record" value.
            num_ok = -1
        End Try

        reappliquerDerniereRecherche()

        NaviguerVersFiche(num_ok)

        Exit Sub

    End Sub
    Private Sub ToolStripTbTotalCollection_Click(sender As Object, e As EventArgs) Handles ToolStripTbTotalCollection.Click

    End Sub
    Private Sub Button1_Click_10(sender As Object, e As EventArgs)



    End Sub

    Private Sub QuitterToolStripMenuItem1_Click_1(sender As Object, e As EventArgs)
        ' The form is closed before the whole application is ended.
        Me.Close()
        Application.Exit()
    End Sub

    Private Sub OuvrirUneCollectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OuvrirUneCollectionToolStripMenuItem.Click
        OuvrirCollection.ShowDialog()
    End Sub

    Private Sub NouvelleCollectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouvelleCollectionToolStripMenuItem.Click
        NouvelleCollection.ShowDialog()
    End Sub

    Private Sub SupprimerUneCollectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SupprimerUneCollectionToolStripMenuItem.Click
        SupprimerCollection.ShowDialog()
    End Sub

    Private Sub RéinitialiserLaBaseDeDonnéeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RéinitialiserLaBaseDeDonnéeToolStripMenuItem.Click

        ' Holds the button the user chose. Because the default button is the second one (No),
        ' pressing Enter does not delete anything.
        Dim okrep As String
        okrep = MessageBox.Show("Attention cette opération va effacer la base de données." + vbCrLf + "Cela entrainera la suppression définitive de toutes les bibliothèques et des fiches qu'elles contiennent." + vbCrLf + vbCrLf + _
                       "êtes-vous certain de vouloir supprimer toutes les bibliothèques ?" + vbCrLf + "(Cette opération entraînera le redemarrage du logiciel)", "Confirmation de suppression", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2, 0, False)
        If okrep = DialogResult.Yes Then

            ' Any exception is shown; if it happens after the copy, the database is already reset
            ' but the application does not restart.
            Try

                ' Overwrites the user's data file in the local application data folder with the
                ' template shipped next to the executable. The True argument allows it to replace
                ' the existing file.
                My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath & "\TemplateDataBooksDB.mdb", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\MesLivres\Data\\DataBooksDB.mdb", True)
                ' Reloads the Monnaie table from the reset file, then disposes the adapter because
                ' the form is about to close.
                MonnaieTableAdapter.FillByAll(MonnaieDBDataSet.Monnaie)
                MonnaieTableAdapter.Dispose()

                ' The default collection name is saved with SaveSetting under the RxField/ListItem
                ' section. License status 3 gets the full title, and every other status gets the
                ' demo title.
                If STATUTLICENCE = 3 Then
                    SaveSetting("RxField", "ListItem", "NCC", "Mes Livres")
                Else
                    SaveSetting("RxField", "ListItem", "NCC", "livres demo")
                End If

                MsgBox("La base de données a été réinitialisée avec succès, l'application va redémarrer.")
                ' Starts a new copy of the same executable, built from the application folder and
                ' the assembly name, before this instance closes.
                Process.Start(My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar & My.Application.Info.AssemblyName & ".exe")
                ' Set before Close, so it is already true while the form is closing.
                RESTAURE_EXIT = True
                Me.Close()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Returns the grid column index whose DisplayIndex equals numColonne. The search starts at
    ''' column 1, so column 0 is never returned as a match, and 0 also means "not found". Example:
    ''' if column 3 is shown in position 1, OrdreChamp(1) returns 3.
    ''' </summary>
    Function OrdreChamp(numColonne As Integer) As Integer

        Dim resultat As Integer
        resultat = 0
        Dim i As Integer
        For i = 1 To MonnaieDataGridView.ColumnCount - 1

            If MonnaieDataGridView.Columns.Item(i).DisplayIndex = numColonne Then
                resultat = i
                Exit For
            End If
        Next
        Return resultat
    End Function

    Private Sub Accueil_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Shows the name of the current collection and the totals of its records once the form is first displayed.
        TextBoxWelviviaCourante.Text = NOM_WELVIVIA_COURANTE
        maj_total()

    End Sub

    Private Sub ValeurEstimeeNCTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub QuantitéNCTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub PrixAchatNCTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Lets only a decimal number be typed. Control keys such as Backspace pass. Digits, comma and
    ''' dot pass. Anything else is rejected with a message. A comma is turned into a dot, and a
    ''' separator is refused when the field is empty or already holds a dot.
    ''' </summary>
    Private Sub CoteNCTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)

        ' Codes below 32 are control characters. They return here and skip the separator checks
        ' below, so editing keys always work.
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False

        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")

        End If

        ' Storing a dot whatever separator was typed keeps a single decimal separator in the text,
        ' which is what the IndexOf(".") test below relies on.
        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)

        End If

        ' Example: typing "," into "12" becomes "." and is accepted, giving "12.". Typing "." into
        ' "12.5", or any separator into an empty field, is refused with no message.
        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(".") >= 0 Or CType(sender, System.Windows.Forms.TextBox).Text = "") Then
            e.Handled = True
        End If

    End Sub

    Private Sub CoteNC_TextChanged(sender As Object, e As EventArgs)


    End Sub

    ''' <summary>
    ''' Same decimal filter as CoteNCTextBox_KeyPress: control keys, digits and one dot, with a
    ''' comma turned into a dot and no leading separator.
    ''' </summary>
    Private Sub CoteOtextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False

        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")

        End If

        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)

        End If

        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(".") >= 0 Or CType(sender, System.Windows.Forms.TextBox).Text = "") Then
            e.Handled = True
        End If
    End Sub

    Private Sub CoteOtextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TextBox1_TextChanged_1(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Same decimal filter as CoteNCTextBox_KeyPress, applied to this price field.
    ''' </summary>
    Private Sub PrixNCTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False

        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")

        End If

        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)

        End If

        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(".") >= 0 Or CType(sender, System.Windows.Forms.TextBox).Text = "") Then
            e.Handled = True
        End If
    End Sub

    Private Sub PrixNCTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Same decimal filter as CoteNCTextBox_KeyPress, applied to this price field.
    ''' </summary>
    Private Sub PrixOTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False

        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")

        End If

        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = Chr(46)

        End If

        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, System.Windows.Forms.TextBox).Text.IndexOf(".") >= 0 Or CType(sender, System.Windows.Forms.TextBox).Text = "") Then
            e.Handled = True
        End If
    End Sub

    Private Sub PrixOTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Whole numbers only: control keys and digits 0 to 9 pass. Every other key, including comma
    ''' and dot, is dropped silently with no message.
    ''' </summary>
    Private Sub QuantitéNCTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Then
            e.Handled = False

        Else
            e.Handled = True

        End If

    End Sub

    Private Sub QuantitéNCTextBox_TextChanged_1(sender As Object, e As EventArgs)

        Try

            If Val(QuantitéTextBox.Text) > 0 Then

            Else

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same digits-only filter as QuantitéNCTextBox_KeyPress.
    ''' </summary>
    Private Sub QuantitéOTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Then
            e.Handled = False

        Else
            e.Handled = True

        End If


    End Sub

    Private Sub QuantitéOTextBox_TextChanged(sender As Object, e As EventArgs)

        Try

            If Val(QuantitéTextBox.Text) > 0 Then

            Else

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Warns on any key typed in the grid except Enter (13). The key is not marked as handled, so
    ''' the grid still receives it after the message.
    ''' </summary>
    Private Sub MonnaieDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MonnaieDataGridView.KeyPress

        If Asc(e.KeyChar) = 13 Then

        Else
            MsgBox("Le tableau est en lecture seule." + vbCrLf + "Veuillez entrer votre texte dans la zone de saisie située dans la partie haute de l'écran", MsgBoxStyle.Information, "Mes Livres")

        End If

    End Sub

    ''' <summary>
    ''' Sets the page that FrmNAV will open, then shows that form modally.
    ''' </summary>
    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs)
        FrmNAV.ADRESSE_A_LANCER = "https://www.amazon.fr/Recherche-d%C3%A9taill%C3%A9e-Livres/b/ref=sv_b_0?ie=UTF8&node=125273011"
        FrmNAV.ShowDialog()
    End Sub

    Private Sub txtboxPoid_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtboxPoid_DoubleClick(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The weight box is raised while the mouse is over it and sent behind other controls when the
    ''' mouse leaves, so it is only on top during hover.
    ''' </summary>
    Private Sub txtboxPoid_MouseHover(sender As Object, e As EventArgs) Handles txtboxPoid.MouseHover
        txtboxPoid.BringToFront()
    End Sub

    Private Sub txtboxPoid_MouseLeave(sender As Object, e As EventArgs) Handles txtboxPoid.MouseLeave
        txtboxPoid.SendToBack()
    End Sub
    ''' <summary>
    ''' Adds valeur to the Etat table if no row matches it. It returns True only when a row was
    ''' inserted. It returns False when a match already exists, when the insert fails, or when an
    ''' outer exception occurs, in which case the Boolean keeps its default. After a successful
    ''' insert the typed dataset table is refilled, so lists bound to it show the new value.
    ''' </summary>
    Function MettreAjourTableEtat(valeur As String) As Boolean
        ' on va insérer une nouvelle valeur dans la table Etat si elle n'y est pas déjà
        Dim problemerencontre As Boolean
        problemerencontre = False
        Try

            Dim cnx As New OleDb.OleDbConnection
            Dim cmd As New OleDb.OleDbCommand
            Dim da As New OleDb.OleDbDataAdapter()
            Dim ds As New DataSet

            Dim dt As New DataTable("Etat")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            Dim stConnString As String = CNXSTRING
            cnx = New OleDb.OleDbConnection(stConnString)
            cnx.Open()
            cmd.Connection = cnx
            ' OleDb takes positional "?" parameters, so the name given below is only a label and
            ' the value binds by order.
            cmd.CommandText = "SELECT * FROM Etat where Etat like ?;"
            cmd.Parameters.AddWithValue("@valeur", valeur)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            'Test si la ligne existe, si elle n'existe pas on l'insére

            If Not dr.HasRows Then
                cnx.Close()
                ' The reader is still attached to the first connection, so the insert is run on a
                ' new connection to the same database.
                cnx = New OleDb.OleDbConnection(stConnString)

                cnx.Open()
                cmd.Connection = cnx
                ' The same command object is reused. The parameter added for the SELECT is still
                ' in its collection, so it supplies the inserted value.
                cmd.CommandText = "INSERT INTO Etat (Etat) VALUES (?)"
                Try
                    ' The adapter only holds the command. ExecuteNonQuery runs it directly, and a
                    ' failure returns False without any report.
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    dr.Close()
                    cnx.Close()
                    MettreAjourTableEtat = False
                    Exit Function
                End Try


                dr.Close()
                cnx.Close()
                ' Cleared here after the insert. Code outside this file reads the flag.
                RECHARGER_ETAT = False
                Try
                    ' Refreshes the cached Etat table. A failure here is reported, but the
                    ' function still returns True because the row was inserted.
                    EtatTableAdapter.Fill(Me.MonnaieDBDataSet.Etat)
                    EtatTableAdapter.Dispose()

                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_MAJTABLEETAT1", "msg=" & ex.Message)
                    problemerencontre = True

                End Try
                MettreAjourTableEtat = True
            Else
                dr.Close()
                cnx.Close()
                MettreAjourTableEtat = False
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_MAJTABLEETAT2", "msg=" & ex.Message)
            problemerencontre = True
        End Try
        ' After any reported error, a second "CONTINUATION_OK" report marks that execution carried
        ' on.
        If problemerencontre Then
            EnvoyerPHP2("CONTINUATION_OK", "")
        End If

    End Function
    ''' <summary>
    ''' Same insert-if-absent logic as MettreAjourTableEtat, applied to the Pays table, with
    ''' RECHARGER_PAYS cleared and PaysTableAdapter refilled after an insert. The return values and
    ''' error reports follow the same rules.
    ''' </summary>
    Function MettreAjourTablePays(valeur As String) As Boolean
        ' on va insérer une nouvelle valeur dans la table Pays si elle n'y est pas déjà
        Dim problemerencontre As Boolean
        problemerencontre = False
        Try

            Dim cnx As New OleDb.OleDbConnection
            Dim cmd As New OleDb.OleDbCommand
            Dim da As New OleDb.OleDbDataAdapter()
            Dim ds As New DataSet

            Dim dt As New DataTable("Pays")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            Dim stConnString As String = CNXSTRING
            cnx = New OleDb.OleDbConnection(stConnString)
            cnx.Open()
            cmd.Connection = cnx
            cmd.CommandText = "SELECT * FROM Pays where Pays like ?;"
            cmd.Parameters.AddWithValue("@valeur", valeur)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            'Test si la ligne existe, si elle n'existe pas on l'insére

            If Not dr.HasRows Then
                cnx.Close()
                cnx = New OleDb.OleDbConnection(stConnString)

                cnx.Open()
                cmd.Connection = cnx
                ' Reuses the command, so the @valeur parameter bound for the SELECT provides the
                ' inserted country.
                cmd.CommandText = "INSERT INTO Pays (Pays) VALUES (?)"
                Try
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    dr.Close()
                    cnx.Close()
                    MettreAjourTablePays = False
                    Exit Function
                End Try


                dr.Close()
                cnx.Close()
                RECHARGER_PAYS = False
                Try
                    PaysTableAdapter.Fill(Me.MonnaieDBDataSet.Pays)
                    PaysTableAdapter.Dispose()

                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_MAJTABLEPAYS1", "msg=" & ex.Message)
                    problemerencontre = True

                End Try

                MettreAjourTablePays = True
            Else
                dr.Close()
                cnx.Close()
                MettreAjourTablePays = False
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_MAJTABLEPAYS2", "msg=" & ex.Message)
            problemerencontre = True


        End Try

        If problemerencontre Then
            EnvoyerPHP2("CONTINUATION_OK", "")
        End If



    End Function
    ''' <summary>
    ''' Same insert-if-absent logic as MettreAjourTableEtat, applied to the Categorie table, with
    ''' RECHARGER_CATEGORIE cleared and CategorieTableAdapter refilled after an insert.
    ''' </summary>
    Function MettreAjourTableCategorie(valeur As String) As Boolean
        ' on va insérer une nouvelle valeur dans la table Categorie si elle n'y est pas déjà
        Dim problemerencontre As Boolean
        problemerencontre = False
        Try

            Dim cnx As New OleDb.OleDbConnection
            Dim cmd As New OleDb.OleDbCommand
            Dim da As New OleDb.OleDbDataAdapter()
            Dim ds As New DataSet

            Dim dt As New DataTable("Categorie")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            Dim stConnString As String = CNXSTRING
            cnx = New OleDb.OleDbConnection(stConnString)
            cnx.Open()
            cmd.Connection = cnx
            cmd.CommandText = "SELECT * FROM Categorie where Categorie like ?;"
            cmd.Parameters.AddWithValue("@valeur", valeur)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            'Test si la ligne existe, si elle n'existe pas on l'insére

            If Not dr.HasRows Then
                cnx.Close()
                cnx = New OleDb.OleDbConnection(stConnString)

                cnx.Open()
                cmd.Connection = cnx
                ' The parameter from the SELECT stays attached and fills the single "?" of this
                ' INSERT.
                cmd.CommandText = "INSERT INTO Categorie (Categorie) VALUES (?)"
                Try
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    dr.Close()
                    cnx.Close()
                    MettreAjourTableCategorie = False
                    Exit Function
                End Try


                dr.Close()
                cnx.Close()
                RECHARGER_CATEGORIE = False
                Try
                    CategorieTableAdapter.Fill(Me.MonnaieDBDataSet.Categorie)
                    CategorieTableAdapter.Dispose()

                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_MAJTABLECATEGORIE1", "msg=" & ex.Message)
                    problemerencontre = True
                End Try

                MettreAjourTableCategorie = True
            Else
                dr.Close()
                cnx.Close()
                MettreAjourTableCategorie = False
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_MAJTABLECATEGORIE2", "msg=" & ex.Message)
            problemerencontre = True


        End Try

        If problemerencontre Then
            EnvoyerPHP2("CONTINUATION_OK", "")
        End If

    End Function
    ''' <summary>
    ''' Same insert-if-absent logic as MettreAjourTableEtat, applied to the Devises table, with
    ''' RECHARGER_DEVISE cleared and DevisesTableAdapter refilled after an insert.
    ''' </summary>
    Function MettreAjourTableDevise(valeur As String) As Boolean
        ' on va insérer une nouvelle valeur dans la table Devises si elle n'y est pas déjà
        Dim problemerencontre As Boolean
        problemerencontre = False
        Try

            Dim cnx As New OleDb.OleDbConnection
            Dim cmd As New OleDb.OleDbCommand
            Dim da As New OleDb.OleDbDataAdapter()
            Dim ds As New DataSet

            Dim dt As New DataTable("Devises")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            Dim stConnString As String = CNXSTRING
            cnx = New OleDb.OleDbConnection(stConnString)
            cnx.Open()
            cmd.Connection = cnx
            cmd.CommandText = "SELECT * FROM Devises where Devises like ?;"
            cmd.Parameters.AddWithValue("@valeur", valeur)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            'Test si la ligne existe, si elle n'existe pas on l'insére

            If Not dr.HasRows Then
                cnx.Close()
                cnx = New OleDb.OleDbConnection(stConnString)

                cnx.Open()
                cmd.Connection = cnx
                ' The parameter from the SELECT stays attached and fills the single "?" of this
                ' INSERT.
                cmd.CommandText = "INSERT INTO Devises (Devises) VALUES (?)"
                Try
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    dr.Close()
                    cnx.Close()
                    MettreAjourTableDevise = False
                    Exit Function
                End Try


                dr.Close()
                cnx.Close()
                RECHARGER_DEVISE = False
                Try
                    DevisesTableAdapter.Fill(Me.MonnaieDBDataSet.Devises)
                    DevisesTableAdapter.Dispose()

                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_MAJTABLEDEVISE1", "msg=" & ex.Message)
                    problemerencontre = True

                End Try

                MettreAjourTableDevise = True
            Else
                dr.Close()
                cnx.Close()
                MettreAjourTableDevise = False
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_MAJTABLEDEVISE2", "msg=" & ex.Message)
            problemerencontre = True

        End Try
        If problemerencontre Then
            EnvoyerPHP2("CONTINUATION_OK", "")
        End If
    End Function
    ''' <summary>
    ''' Same insert-if-absent logic on the Couleur table, with RECHARGER_COULEUR cleared after an
    ''' insert. Unlike the other four, it reports nothing: errors in the refill or anywhere else are
    ''' swallowed, and an outer exception leaves the default False result.
    ''' </summary>
    Function MettreAjourTableAppreciation(valeur As String) As Boolean
        ' on va insérer une nouvelle valeur dans la table Couleur si elle n'y est pas déjà
        Try

            Dim cnx As New OleDb.OleDbConnection
            Dim cmd As New OleDb.OleDbCommand
            Dim da As New OleDb.OleDbDataAdapter()
            Dim ds As New DataSet

            Dim dt As New DataTable("Couleur")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            cnx = New OleDb.OleDbConnection(CNXSTRING)
            cnx.Open()
            cmd.Connection = cnx
            cmd.CommandText = "SELECT * FROM Couleur where Couleur like ?;"
            cmd.Parameters.AddWithValue("@valeur", valeur)
            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
            'Test si la ligne existe, si elle n'existe pas on l'insére

            If Not dr.HasRows Then
                cnx.Close()
                cnx = New OleDb.OleDbConnection(CNXSTRING)

                cnx.Open()
                cmd.Connection = cnx
                ' The parameter from the SELECT stays attached and fills the single "?" of this
                ' INSERT.
                cmd.CommandText = "INSERT INTO Couleur (Couleur) VALUES (?)"
                Try
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    dr.Close()
                    cnx.Close()
                    MettreAjourTableAppreciation = False
                    Exit Function
                End Try


                dr.Close()
                cnx.Close()
                RECHARGER_COULEUR = False
                Try
                    ' A failed refill is ignored, and the function still returns True below
                    ' because the row was already inserted.
                    CouleurTableAdapter.Fill(Me.MonnaieDBDataSet.Couleur)
                    CouleurTableAdapter.Dispose()
                Catch ex As Exception

                End Try
                MettreAjourTableAppreciation = True
            Else
                dr.Close()
                cnx.Close()
                MettreAjourTableAppreciation = False
            End If
        Catch ex As Exception

        End Try
    End Function



End Class
