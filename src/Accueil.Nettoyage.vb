' Partial code for the main form that tidies the Monnaie table and its lookup tables, returns the
' grid to a given record, shows tooltips for status-strip buttons, manages the image of the
' current record, and handles right-clicks on the grid. Each lookup-removal function opens an
' OleDb connection from CNXSTRING and checks whether any Monnaie row still uses the value. Only if
' none does is the value deleted from its lookup table, on a fresh connection. Loading and pasting
' both fit a picture into AversPictureBox, targeting at least 220 by 270, and then set SAVE_IMAGE.
' The grid mouse handlers share MouseX, MouseY and NUMCOURANT with the rest of the form.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging

Partial Public Class Accueil

#Region "compte doublons"

    ''' <summary>
    ''' Deletes Monnaie rows whose Seq is NULL and reports the count removed through EnvoyerPHP2.
    ''' The count is taken as the difference between CountDeMonnaie before and after the DELETE, so
    ''' if the DELETE fails the error is reported and the tally is normally 0.
    ''' </summary>
    Public Sub Suppression_Lignes_vides()
        Dim Combien_Avant = MonnaieTableAdapter.CountDeMonnaie.Value
        Dim sSQL As String
        Dim cmd As New OleDb.OleDbCommand
        Dim cn As OleDb.OleDbConnection = New OleDb.OleDbConnection(CNXSTRING)
        cn.Open()
        Try
            ' Only rows with a missing Seq are targeted; rows with any Seq value, including an
            ' empty one, are kept.
            sSQL = "DELETE FROM Monnaie WHERE Seq IS NULL"
            cmd = New OleDb.OleDbCommand(sSQL, cn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            EnvoyerPHP2("Erreur_Suppression_Lignes_vides", ex.Message)
        End Try
        cn.Close()
        Dim Combien_Apres = MonnaieTableAdapter.CountDeMonnaie.Value
        Dim nbsup = Combien_Avant - Combien_Apres
        EnvoyerPHP2("LIGNES_VIDES_SUPPRIMES:", nbsup.ToString)
    End Sub

#End Region

#Region "Suppression élément de liste"

    ''' <summary>
    ''' Returns True only if no Monnaie row has an Epoque matching valeur and the DELETE on Couleur
    ''' then runs without error. It returns False if the value is still in use or the DELETE throws.
    ''' Any error in the lookup or in opening a connection is swallowed by the outer Catch, and the
    ''' function then returns its default False.
    ''' </summary>
    Public Function Supprimer_Appreciation_Non_Utilise(ByVal valeur As String) As Boolean
        Dim Connex As OleDb.OleDbConnection = New OleDb.OleDbConnection()
        Dim commande As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim Adapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Try
            Connex = New OleDb.OleDbConnection(CNXSTRING)
            Connex.Open()
            commande.Connection = Connex
            commande.CommandText = "SELECT * FROM Monnaie where Epoque like ?;"
            ' A Nothing value is sent as an empty string. The parameter stays on the command, so
            ' the later DELETE binds the same value to its ? placeholder.
            commande.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim reader As OleDb.OleDbDataReader = commande.ExecuteReader()
            ' HasRows is enough here: a single matching row means the value is still used, and no
            ' rows are read.
            If reader.HasRows = False Then
                Connex.Close()
                ' A new connection is opened for the DELETE while the reader from the SELECT has
                ' not yet been closed.
                Connex = New OleDb.OleDbConnection(CNXSTRING)
                Connex.Open()
                commande.Connection = Connex
                commande.CommandText = "DELETE FROM Couleur WHERE Couleur like ?;"
                Supprimer_Appreciation_Non_Utilise = True
                Try
                    ' The adapter only holds the command here; ExecuteNonQuery runs the DELETE
                    ' directly on commande.
                    Adapt.UpdateCommand = commande
                    Adapt.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    reader.Close()
                    Connex.Close()
                    Supprimer_Appreciation_Non_Utilise = False
                    Exit Function
                End Try
                reader.Close()
                Connex.Close()
            Else
                reader.Close()
                Connex.Close()
                Supprimer_Appreciation_Non_Utilise = False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as Supprimer_Appreciation_Non_Utilise: checks Monnaie.Pays for valeur and
    ''' deletes from Pays only if no row uses it. Returns True on a successful DELETE, and False if
    ''' the value is in use or on any error.
    ''' </summary>
    Public Function Supprimer_Auteur_Non_Utilise(ByVal valeur As String) As Boolean
        Dim Connex As OleDb.OleDbConnection = New OleDb.OleDbConnection()
        Dim commande As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim Adapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Try
            Connex = New OleDb.OleDbConnection(CNXSTRING)
            Connex.Open()
            commande.Connection = Connex
            commande.CommandText = "SELECT * FROM Monnaie where Pays like ?;"
            commande.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim reader As OleDb.OleDbDataReader = commande.ExecuteReader()
            If reader.HasRows = False Then
                Connex.Close()
                Connex = New OleDb.OleDbConnection(CNXSTRING)
                Connex.Open()
                commande.Connection = Connex
                ' The ? reuses the @valeur parameter added for the SELECT above.
                commande.CommandText = "DELETE FROM Pays WHERE Pays like ?;"
                Supprimer_Auteur_Non_Utilise = True
                Try
                    Adapt.UpdateCommand = commande
                    Adapt.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    reader.Close()
                    Connex.Close()
                    Supprimer_Auteur_Non_Utilise = False
                    Exit Function
                End Try
                reader.Close()
                Connex.Close()
            Else
                reader.Close()
                Connex.Close()
                Supprimer_Auteur_Non_Utilise = False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Checks Monnaie.Categorie and deletes the matching value from the Categorie table only when
    ''' no Monnaie row uses it. Returns True after a DELETE that does not throw, and False
    ''' otherwise.
    ''' </summary>
    Public Function Supprimer_Editeur_Non_Utilise(ByVal valeur As String) As Boolean
        Dim Connex As OleDb.OleDbConnection = New OleDb.OleDbConnection()
        Dim commande As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim Adapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Try
            Connex = New OleDb.OleDbConnection(CNXSTRING)
            Connex.Open()
            commande.Connection = Connex
            commande.CommandText = "SELECT * FROM Monnaie where Categorie like ?;"
            commande.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim reader As OleDb.OleDbDataReader = commande.ExecuteReader()
            If reader.HasRows = False Then
                Connex.Close()
                Connex = New OleDb.OleDbConnection(CNXSTRING)
                Connex.Open()
                commande.Connection = Connex
                ' The ? again binds the earlier @valeur parameter. Because LIKE is used, wildcard
                ' characters inside valeur act as patterns in both queries.
                commande.CommandText = "DELETE FROM Categorie WHERE Categorie like ?;"
                Supprimer_Editeur_Non_Utilise = True
                Try
                    Adapt.UpdateCommand = commande
                    Adapt.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    reader.Close()
                    Connex.Close()
                    Supprimer_Editeur_Non_Utilise = False
                    Exit Function
                End Try
                reader.Close()
                Connex.Close()
            Else
                reader.Close()
                Connex.Close()
                Supprimer_Editeur_Non_Utilise = False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Checks Monnaie.Etat and removes valeur from the Etat table only if it is unused. The return
    ''' value follows the same rules as the other removal functions.
    ''' </summary>
    Public Function Supprimer_Collection_Non_Utilise(ByVal valeur As String) As Boolean
        Dim Connex As OleDb.OleDbConnection = New OleDb.OleDbConnection()
        Dim commande As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim Adapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Try
            Connex = New OleDb.OleDbConnection(CNXSTRING)
            Connex.Open()
            commande.Connection = Connex
            commande.CommandText = "SELECT * FROM Monnaie where Etat like ?;"
            commande.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim reader As OleDb.OleDbDataReader = commande.ExecuteReader()
            If reader.HasRows = False Then
                Connex.Close()
                Connex = New OleDb.OleDbConnection(CNXSTRING)
                Connex.Open()
                commande.Connection = Connex
                commande.CommandText = "DELETE FROM Etat WHERE Etat like ?;"
                Supprimer_Collection_Non_Utilise = True
                Try
                    Adapt.UpdateCommand = commande
                    Adapt.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    reader.Close()
                    Connex.Close()
                    Supprimer_Collection_Non_Utilise = False
                    Exit Function
                End Try
                reader.Close()
                Connex.Close()
            Else
                reader.Close()
                Connex.Close()
                Supprimer_Collection_Non_Utilise = False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Checks the Matière column of Monnaie and removes valeur from the Matière table only if it is
    ''' unused. It returns True on a successful DELETE, and False when the value is still used or an
    ''' error occurs.
    ''' </summary>
    Public Function Supprimer_Genre_Non_Utilise(ByVal valeur As String) As Boolean
        Dim Connex As OleDb.OleDbConnection = New OleDb.OleDbConnection()
        Dim commande As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim Adapt As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter()
        Try
            Connex = New OleDb.OleDbConnection(CNXSTRING)
            Connex.Open()
            commande.Connection = Connex
            commande.CommandText = "SELECT * FROM Monnaie where Matière like ?;"
            commande.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim reader As OleDb.OleDbDataReader = commande.ExecuteReader()
            If reader.HasRows = False Then
                Connex.Close()
                Connex = New OleDb.OleDbConnection(CNXSTRING)
                Connex.Open()
                commande.Connection = Connex
                commande.CommandText = "DELETE FROM Matière WHERE Matière like ?;"
                Supprimer_Genre_Non_Utilise = True
                Try
                    Adapt.UpdateCommand = commande
                    Adapt.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    reader.Close()
                    Connex.Close()
                    Supprimer_Genre_Non_Utilise = False
                    Exit Function
                End Try
                reader.Close()
                Connex.Close()
            Else
                reader.Close()
                Connex.Close()
                Supprimer_Genre_Non_Utilise = False
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Naviguer vers Fiche"       'Après ajout d'une nouvelle fiche pour mettre le focus dessus

    ''' <summary>
    ''' Makes the grid row whose Num cell equals numfiche the current row by setting CurrentCell to
    ''' its first cell, which also scrolls it into view. A value of -1 means no record and returns
    ''' at once. If no row matches, the selection is left as it was.
    ''' </summary>
    Public Sub NaviguerVersFiche(numfiche As Integer)
        If numfiche = -1 Then Exit Sub
        Try
            Dim i = 0
            For i = 0 To MonnaieDataGridView.RowCount - 1
                ' Val turns the cell text into a number, so a Num of "12" matches numfiche 12. Any
                ' exception, such as a cell with no value, ends the search silently through the
                ' Catch.
                If Val(MonnaieDataGridView.Rows(i).Cells("Num").Value.ToString) = numfiche Then
                    MonnaieDataGridView.CurrentCell = MonnaieDataGridView.Rows(i).Cells(0)
                    Exit Sub
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Evènement ToolStrip et ToolBar"

    ''' <summary>
    ''' A press on the column header row (RowIndex -1) records the Num of the current row in
    ''' NUMCOURANT, or -1 when there is no current row or its Num cannot be read. Presses on data
    ''' rows leave NUMCOURANT unchanged. MonnaieDataGridView_CellMouseClick also handles this same
    ''' CellMouseDown event.
    ''' </summary>
    Private Sub MonnaieDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MonnaieDataGridView.CellMouseDown
        If e.RowIndex = -1 Then
            Try
                NUMCOURANT = Val(MonnaieDataGridView.CurrentRow.Cells("Num").Value.ToString)
            Catch ex As Exception
                NUMCOURANT = -1
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toolbar tooltips use the rectangular style and appear 20 pixels below the cursor. The screen
    ''' position is converted to StatusStrip1 client coordinates because Show positions the tip
    ''' relative to that control.
    ''' </summary>
    Private Sub ToolStripButton8_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton8.MouseHover
        ToolTip1.IsBalloon = False
        Dim pos As New Point(MousePosition.X, MousePosition.Y + 20)
        pos = StatusStrip1.PointToClient(pos)
        ToolTip1.Show("Afficher tout", StatusStrip1, pos)
    End Sub

    ''' <summary>
    ''' Hides the tip and restores the balloon style, so other uses of ToolTip1 keep balloons.
    ''' </summary>
    Private Sub ToolStripButton8_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripButton8.MouseLeave
        ToolTip1.Hide(StatusStrip1)
        ToolTip1.IsBalloon = True
    End Sub

    ''' <summary>
    ''' Same rectangular tooltip placement as ToolStripButton8, with its own text.
    ''' </summary>
    Private Sub ToolStripButton9_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton9.MouseHover
        ToolTip1.IsBalloon = False
        Dim pos As New Point(MousePosition.X, MousePosition.Y + 20)
        pos = StatusStrip1.PointToClient(pos)
        ToolTip1.Show("Réappliquer dernière recherche", StatusStrip1, pos)
    End Sub

    Private Sub ToolStripButton9_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripButton9.MouseLeave
        ToolTip1.Hide(StatusStrip1)
        ToolTip1.IsBalloon = True
    End Sub
    ''' <summary>
    ''' Same tooltip placement, describing the button that re-applies the last multi-column sort.
    ''' </summary>
    Private Sub ToolStripButton4_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton4.MouseHover
        ToolTip1.IsBalloon = False
        Dim pos As New Point(MousePosition.X, MousePosition.Y + 20)
        pos = StatusStrip1.PointToClient(pos)
        ToolTip1.Show("Réappliquer dernier tri multicolonnes", StatusStrip1, pos)
    End Sub

    Private Sub ToolStripButton4_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripButton4.MouseLeave
        ToolTip1.Hide(StatusStrip1)
        ToolTip1.IsBalloon = True
    End Sub

    ''' <summary>
    ''' Same placement for the new-version indicator; the matching MouseLeave handler brings balloon
    ''' mode back.
    ''' </summary>
    Private Sub ToolStripNewVersionDispo_MouseHover(sender As Object, e As EventArgs) Handles ToolStripNewVersionDispo.MouseHover
        ToolTip1.IsBalloon = False
        Dim pos As New Point(MousePosition.X, MousePosition.Y + 20)
        pos = StatusStrip1.PointToClient(pos)
        ToolTip1.Show("Télécharger la dernière version", StatusStrip1, pos)
    End Sub

    Private Sub ToolStripNewVersionDispo_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripNewVersionDispo.MouseLeave
        ToolTip1.Hide(StatusStrip1)
        ToolTip1.IsBalloon = True
    End Sub

    ''' <summary>
    ''' Offers to delete the demo library named in nom. All of these conditions must hold:
    ''' STATUTLICENCE is 1, VCOMP is False, the open library is not the demo, the whole Monnaie
    ''' table has at most 40 records, and the demo holds more than one record.
    ''' </summary>
    Sub Proposition_Suppression_WelviviaDemo()
        Dim nom As String = "livres demo"
        If STATUTLICENCE = 1 And VCOMP = False Then
            If NOM_WELVIVIA_COURANTE <> nom Then
                If Val(MonnaieTableAdapter.CountDeMonnaie.Value.ToString) <= 40 Then
                    If Val(MonnaieTableAdapter.CountWelviviaType(nom).Value.ToString) > 1 Then
                        Dim cfu As String = MsgBox("Souhaitez vous supprimer la Bibliothèque """ & nom & """ ?" & vbCrLf & "(la suppression permet la saisie de fiches supplémentaires dans la version gratuite du logiciel)", vbYesNo, "Supprimer la bibliothèque de démo")
                        ' The MsgBox result is stored as text, and 6 is the Yes result; any other
                        ' answer leaves the data untouched.
                        If cfu = 6 Then
                            Try
                                ' The Sequence entry is deleted before the Monnaie records of the
                                ' library. Any exception is swallowed, which also skips the
                                ' success message.
                                SequenceTableAdapter.DeleteWelvivia(nom)
                                SequenceTableAdapter.Dispose()
                                MonnaieTableAdapter.DeleteCollection(nom)
                                MonnaieTableAdapter.Dispose()
                                MsgBox("Bibliothèque """ & nom & """ supprimée avec succès")
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads an image file into AversPictureBox and saves the record. The image is scaled down to
    ''' fit the box when it is larger than the box, and its orientation is corrected where needed.
    ''' </summary>
    Private Sub BtAvers_Click_1(sender As Object, e As EventArgs) Handles BtAvers.Click
        Dim monimage As Bitmap
        Dim CritRedim As Single
        Dim hl As Single
        Dim ratio As Single
        Dim redimentionnercar As Boolean = False

        'Définition du ratio limite
        CritRedim = 1.16

        ' The last folder used is kept in the ValvoTix/ListItem/CHIM setting, with a folder under
        ' LocalApplicationData as the default.
        Dim PathDefautImage As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\MesLivres\Livres"
        Dim PathImage As String = GetSetting("ValvoTix", "ListItem", "CHIM", PathDefautImage)
        OpenFileDialog1.InitialDirectory = PathImage
        OpenFileDialog1.Filter = "Images (*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG;*.TIFF)|*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG;*.TIFF;*.bmp;*.jpg;*.jpeg;*.gif;*.png;*.tiff|" & _
          "All files (*.*)|*.*"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                monimage = Image.FromFile(OpenFileDialog1.FileName)
            Catch
                MsgBox("Le codage de cette image n'est pas pris en charge", MsgBoxStyle.Critical)
                Exit Sub
            End Try

            'Définition largeur/Hauteur de l'image importée
            Dim w As Integer = monimage.Width
            Dim h As Integer = monimage.Height

            Dim hhh As Integer
            Dim www As Integer

            ' A box smaller than 220 wide or 270 high is treated as 220 by 270, so images never
            ' shrink below that size.
            If AversPictureBox.Height < 270 Or AversPictureBox.Width < 220 Then
                hhh = 270
                www = 220
            Else
                hhh = AversPictureBox.Height
                www = AversPictureBox.Width
            End If

            ' Example with a 220 by 270 target: a 1000 by 2000 image has hl 2, so ratio is
            ' 270/2000 = 0.135 and the thumbnail is 135 by 270. An 800 by 600 image has hl 0.75,
            ' so ratio is 220/800 = 0.275, giving 220 by 165. When neither branch applies, no
            ' resize happens.
            hl = h / w

            If hl >= CritRedim And h > hhh Then
                ratio = hhh / h
                redimentionnercar = True
            End If

            If hl < CritRedim And w > www Then
                ratio = www / w
                redimentionnercar = True
            End If

            If redimentionnercar Then
                Try
                    Dim toInt As Integer 'Used only for the RoatteFlip test
                    ' IndexOf returns -1 when the image carries no orientation property, which
                    ' skips the rotation block.
                    Dim propItemOrientation As Integer = Array.IndexOf(monimage.PropertyIdList, &H112) 'You should put this part in a variable because you
                    'will not get good answers about the prop item id number by individual fields control because this isn't the way you
                    'entered the Propid numbers ( see here : https://msdn.microsoft.com/en-us/library/system.drawing.imaging.propertyitem.id(v=vs.110).aspx
                    If propItemOrientation >= 0 Then
                        Dim propOrientation As PropertyItem = monimage.GetPropertyItem(&H112)
                        ' The tag is used only when it holds a single 16-bit value (type 3, 2
                        ' bytes).
                        If propOrientation.Type = 3 AndAlso propOrientation.Len = 2 Then
                            Dim orientationValue As UInt16 = (BitConverter.ToUInt16(monimage.GetPropertyItem(&H112).Value, 0))
                            ' Values 8 and 6 turn the image a quarter turn, so w and h are swapped
                            ' to keep the thumbnail sizes matching the rotated picture. Value 3 is
                            ' a half turn and keeps the sizes as they are. The ratio was computed
                            ' before the swap.
                            If orientationValue = 8 Then
                                monimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                toInt = h
                                h = w
                                w = toInt
                                EnvoyerPHP2("RotateFlip8", "OK")
                            ElseIf orientationValue = 3 Then
                                monimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                                EnvoyerPHP2("RotateFlip3", "OK")
                            ElseIf orientationValue = 6 Then
                                monimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                                toInt = h
                                h = w
                                w = toInt
                                EnvoyerPHP2("RotateFlip6", "OK")
                            End If
                        End If
                    End If
                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_RotateFlip", ex.Message)
                End Try
                ' CInt rounds the scaled sizes to whole pixels.
                monimage = monimage.GetThumbnailImage(CInt(w * ratio), CInt(h * ratio), Nothing, Nothing)
            Else
                ' An image that needs no resize is read again from the file as it is, without any
                ' orientation correction.
                monimage = Image.FromFile(OpenFileDialog1.FileName)
            End If

            AversPictureBox.Image = monimage

            ' Flags the image as changed so that SaveEnregistrement writes it along with the
            ' record. The chosen folder is then remembered for the next dialog.
            SAVE_IMAGE = True
            SaveEnregistrement()
            SaveSetting("ValvoTix", "ListItem", "CHIM", Path.GetDirectoryName(OpenFileDialog1.FileName))
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, clears the image and saves the record with the image flag set.
    ''' </summary>
    Private Sub Button_Sup_Image_Click(sender As Object, e As EventArgs) Handles Button_Sup_Image.Click
        If MsgBox("Confirmez-vous la suppression de l'image ?  ", MsgBoxStyle.YesNo, "Confirmation") = vbYes Then
            AversPictureBox.Image = Nothing
            SAVE_IMAGE = True
            SaveEnregistrement()
        End If
    End Sub

    ''' <summary>
    ''' Pastes a clipboard image into AversPictureBox. It uses the same fitting rules as
    ''' BtAvers_Click_1, except that the tall/wide threshold is the box's own height/width ratio
    ''' instead of 1.16. It sets SAVE_IMAGE but does not call SaveEnregistrement here. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub Button_Paste_Click(sender As Object, e As EventArgs) Handles Button_Paste.Click
        If My.Computer.Clipboard.ContainsImage Then
            Dim imag As Bitmap
            Dim rig As Single
            Dim lrg As Integer
            Dim haut As Integer
            Dim CritRed As Single
            Dim ok As Single
            Dim rr As Boolean
            rr = False
            Try
                Dim hhh As Integer
                Dim www As Integer
                If AversPictureBox.Height < 270 Or AversPictureBox.Width < 220 Then
                    hhh = 270
                    www = 220
                Else
                    hhh = AversPictureBox.Height
                    www = AversPictureBox.Width
                End If
                ' With the 220 by 270 minimum, the threshold is 270/220, which is about 1.227.
                CritRed = hhh / www
                imag = My.Computer.Clipboard.GetImage
                lrg = imag.Width
                haut = imag.Height
                ' Example: a 600 by 400 image gives rig 0.667, below the threshold and wider than
                ' 220, so ok is 220/600 and the size becomes 220 by about 147.
                rig = haut / lrg
                If rig >= CritRed And haut > hhh Then
                    ok = hhh / haut
                    rr = True
                End If
                If rig < CritRed And lrg > www Then
                    ok = www / lrg
                    rr = True
                End If
                If rr Then
                    ' The Single products are converted to Integer sizes for GetThumbnailImage.
                    Me.AversPictureBox.Image = imag.GetThumbnailImage((lrg * ok), (haut * ok), Nothing, Nothing)
                Else
                    Me.AversPictureBox.Image = imag
                End If
                SAVE_IMAGE = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the current image to the clipboard only when there is one.
    ''' </summary>
    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        If AversPictureBox.Image IsNot Nothing Then
            My.Computer.Clipboard.SetImage(AversPictureBox.Image)
        End If
    End Sub

    ''' <summary>
    ''' The context-menu entries trigger the buttons, so paste and delete logic exists only in the
    ''' button handlers.
    ''' </summary>
    Private Sub CollerLimageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CollerLimageToolStripMenuItem.Click
        Button_Paste.PerformClick()
    End Sub

    Private Sub SupprimerLimageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SupprimerLimageToolStripMenuItem.Click
        Button_Sup_Image.PerformClick()
    End Sub

    ''' <summary>
    ''' When a newer version is flagged and VCOMP is False, a click on the grid offers the download.
    ''' The prompt appears at most once per version and month number, tracked as "version-month" in
    ''' the PMAJ setting.
    ''' </summary>
    Private Sub MonnaieDataGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles MonnaieDataGridView.CellClick
        If ToolStripNewVersionDispo.Visible = True And VCOMP = False Then
            Dim mois As String = Month(Date.Now).ToString
            If GetSetting("ValvoTix", "ListItem", "PMAJ", "") <> NEW_VERSION & "-" & mois Then
                If NEW_VERSION <> "" Then
                    ' The setting is saved before asking, so declining also suppresses the prompt
                    ' until the version or the month changes. No prompt is shown while NEW_VERSION
                    ' is empty.
                    SaveSetting("ValvoTix", "ListItem", "PMAJ", NEW_VERSION & "-" & mois)
                    If MessageBox.Show("Une version plus récente du logiciel est disponible." & vbCrLf & "Voulez-vous la télécharger maintenant ?", "Télécharger la dernière version", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, 0, False) = DialogResult.Yes Then MiseAjour.ShowDialog()
                End If
            End If
        End If
    End Sub
    Private Sub Button1_Click_4(sender As Object, e As EventArgs)
        Dim chaine As String = "aaaaaa%F0%9F%A6zzzzzzzzz"
        chaine = Regex.Replace(chaine, "\%F0\%9F\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]", "")
        MsgBox(chaine)
    End Sub

    ''' <summary>
    ''' Stops the grid from throwing on data errors in cell values, so bad values do not interrupt
    ''' display or editing.
    ''' </summary>
    Private Sub MonnaieDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles MonnaieDataGridView.DataError
        e.ThrowException = False
    End Sub


    Private Sub Button1_Click_11(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click_16(sender As Object, e As EventArgs)
        Dim c As String
        c = "DEBUTaaaaaa<div 1>aaaaaaaa<div2>bbbbbb<div3>CCCCCCCC</div>DDDDDDD<div 111111>EEEE</div>FFFFFFFF</div>GGGGGGG</div>GGGG<div ....44>GGfin</div>FINNNNNNNNNNNNNNNNN</div>QQ"
        Do
            Dim pos_fin_div As Integer = InStr(c, "</div>")
            Dim pos_deb_div = InStr(c, "<div")
            If pos_fin_div > pos_deb_div And pos_deb_div > 0 Then
                c = Regex.Replace(c, "(?<!<div.[^>]*>.*)<div.[^>]*>", "", RegexOptions.IgnoreCase)
                c = Regex.Replace(c, "(?<!</div>.*)</div>", "", RegexOptions.IgnoreCase)
            Else
                Exit Do
            End If
        Loop
        MsgBox(c)
    End Sub

    ''' <summary>
    ''' Keeps the press position in grid client coordinates; the row context menu opens at that
    ''' point.
    ''' </summary>
    Private Sub MonnaieDataGridView_MouseDown(sender As Object, e As MouseEventArgs) Handles MonnaieDataGridView.MouseDown
        MouseX = e.X
        MouseY = e.Y
    End Sub

    ''' <summary>
    ''' Runs on CellMouseDown. A right press on a data row opens ContextMenuStrip2 after adjusting
    ''' the selection. If the row already holds a selected cell, every row that holds a selected
    ''' cell becomes fully selected and is counted. Otherwise the pressed row becomes the current
    ''' row and the only selection.
    ''' </summary>
    Private Sub MonnaieDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MonnaieDataGridView.CellMouseDown
        Dim ht As DataGridView.HitTestInfo
        ht = MonnaieDataGridView.HitTest(e.X, e.Y)
        Dim nbrselect As Integer = 0
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso e.RowIndex > -1 Then
            If LigneActive(e.RowIndex) Then
                For r = 0 To MonnaieDataGridView.RowCount - 1
                    For c = 0 To MonnaieDataGridView.ColumnCount - 1
                        If MonnaieDataGridView.Rows(r).Cells(c).Selected Then
                            MonnaieDataGridView.Rows(r).Selected = True
                            nbrselect += 1
                            Exit For
                        End If
                    Next
                Next
            Else
                MonnaieDataGridView.CurrentCell = MonnaieDataGridView.Rows(e.RowIndex).Cells(0)
                MonnaieDataGridView.ClearSelection()
                MonnaieDataGridView.Rows(e.RowIndex).Selected = True
            End If

            ' Deplacer (RenumFiche) is enabled only when at most one row is selected. In the
            ' single-row branch nbrselect stays 0, so it is enabled there.
            If nbrselect > 1 Then
                DeplacerTSMenu.Enabled = False
            Else
                DeplacerTSMenu.Enabled = True
            End If
            ContextMenuStrip2.Show(MonnaieDataGridView, New Point(MouseX, MouseY))
        End If
    End Sub

    ''' <summary>
    ''' True as soon as any cell of row indice is selected. It scans columns left to right and stops
    ''' at the first selected cell.
    ''' </summary>
    Private Function LigneActive(indice As Integer) As Boolean
        LigneActive = False
        For c = 0 To MonnaieDataGridView.ColumnCount - 1
            If MonnaieDataGridView.Rows(indice).Cells(c).Selected Then
                LigneActive = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' The context-menu commands delegate to existing routines and dialogs, which act on the
    ''' selection prepared in MonnaieDataGridView_CellMouseClick.
    ''' </summary>
    Private Sub SupprimerTSMenu_Click(sender As Object, e As EventArgs) Handles SupprimerTSMenu.Click
        Call SupprimerFiche()
    End Sub

    Private Sub DupliquerTSMenu_Click(sender As Object, e As EventArgs) Handles DupliquerTSMenu.Click
        copier_fiche_multiple()
    End Sub

    Private Sub DeplacerTSMenu_Click(sender As Object, e As EventArgs) Handles DeplacerTSMenu.Click
        RenumFiche.ShowDialog()
    End Sub

    Private Sub TransfererTSMenu_Click(sender As Object, e As EventArgs) Handles TransfererTSMenu.Click
        CopierVersAutreBiblio.ShowDialog()
    End Sub

#End Region

End Class
