' Shrinks an image file so it fits the obverse picture box, then stores the file's bytes in the
' Avers column of the Monnaie row matching the given Seq and COL_TYPE. InsertImage asks
' Redim_Image for a scale factor. Only when that factor is below 1 does it write a smaller JPEG
' copy under the temp folder's "sc" subfolder and read from that copy instead.
Imports System.IO
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D


Partial Public Class Accueil

    Private Sub InsertImage(ByVal NUM_seq As Integer, ByVal N_welvivia As String, ByVal ImagePath As String)

        Dim fs As FileStream
        Dim sr As StreamReader

        Dim length As Integer
        Dim ImageB() As Byte

        Dim MemoryImage As Bitmap = New Bitmap(ImagePath)
        ' H2 is 1 when the image already fits, so the original file is stored unchanged.
        Dim H2 As Single = Redim_Image(MemoryImage)

        If H2 < 1 Then
            Try
                Dim NewWidth As Integer = Convert.ToInt32(MemoryImage.Width * H2)
                Dim Newheight As Integer = Convert.ToInt32(MemoryImage.Height * H2)

                Dim bmp As Bitmap = New Bitmap(NewWidth, Newheight)
                Dim g As Graphics = Graphics.FromImage(bmp)

                g.SmoothingMode = SmoothingMode.Default
                g.CompositingQuality = CompositingQuality.Default
                g.InterpolationMode = InterpolationMode.Low
                g.DrawImage(MemoryImage, 0, 0, bmp.Width, bmp.Height)

                Dim DossierSauvegarde As String
                If My.Computer.FileSystem.DirectoryExists(Path.GetTempPath() & "sc") = False Then
                    Dim di As DirectoryInfo = New DirectoryInfo(Path.GetTempPath)
                    di.CreateSubdirectory("sc")
                End If
                DossierSauvegarde = Path.GetTempPath & "sc"
                ' The copy keeps the source file name. If anything fails before ImagePath is
                ' reassigned below, the error is swallowed and the original file's bytes are
                ' stored instead.
                bmp.Save(DossierSauvegarde & Path.DirectorySeparatorChar & System.IO.Path.GetFileName(ImagePath), ImageFormat.Jpeg)
                g.Dispose()
                bmp.Dispose()
                ImagePath = DossierSauvegarde & Path.DirectorySeparatorChar & System.IO.Path.GetFileName(ImagePath)

            Catch ex As Exception
            End Try
        End If
        ' A Bitmap built from a file keeps that file open until disposed, so it is released before
        ' the file is read below.
        MemoryImage.Dispose()


        Try

            fs = New FileStream(ImagePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)

            ' The buffer is sized to the whole file and filled by a single Read call.
            Dim rawData() As Byte = New Byte(CInt(fs.Length - 1)) {}
            fs.Read(rawData, 0, CInt(fs.Length))
            ImageB = rawData
            length = CInt(fs.Length)

            Dim cnx As New OleDbConnection(CNXSTRING)

            ' OleDb binds parameters by position, so the two parameters must be added in the same
            ' order as their placeholders.
            Dim M_requete As String = "UPDATE Monnaie SET [Avers]=@Image1 WHERE Seq=" & NUM_seq & " AND COL_TYPE= @ColType"
            Dim cmd As New OleDbCommand(M_requete, cnx)

            Dim bc As OleDbParameter = cmd.Parameters.Add("@Image1", OleDbType.Binary, length)
            bc.Value = ImageB
            ' A Nothing N_welvivia is bound as an empty string.
            cmd.Parameters.AddWithValue("@ColType", If(N_welvivia, String.Empty))

            sr.Close()

            cnx.Open()
            cmd.ExecuteNonQuery()
            cnx.Close()

        Catch ex As Exception
            ' A read or update failure is reported through EnvoyerPHP2 with the type and message
            ' and is not rethrown.
            EnvoyerPHP2("ERREUR_InsertImage", N_welvivia & "|" & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Returns the factor that fits the image inside the box along its limiting side, or 1 if no
    ''' shrinking is needed. For example, a 300-high by 250-wide box has ratio 1.2. A 1000-wide by
    ''' 600-high image has ratio 0.6 and is wider than 250, so the factor is 250/1000 = 0.25.
    ''' </summary>
    Public Function Redim_Image(ByVal memoryImage As Bitmap) As Single
        Dim taux As Single = 1

        Dim Hauteur_MemoryImage As Integer
        Dim Largeur_MemoryImage As Integer

        Dim Ratio_Image As Single
        Dim Ratio_Box As Single

        Dim Ratio_H_Box As Integer
        Dim Ratio_L_Box As Integer


        ' Boxes smaller than 270 by 220 are treated as 270 high by 220 wide, so images are never
        ' scaled below that size.
        If (Me.AversPictureBox.Height < 270 Or Me.AversPictureBox.Width < 220) Then
            Ratio_H_Box = 270
            Ratio_L_Box = 220
        Else
            Ratio_H_Box = Me.AversPictureBox.Height
            Ratio_L_Box = Me.AversPictureBox.Width
        End If

        Ratio_Box = Ratio_H_Box / Ratio_L_Box

        Largeur_MemoryImage = memoryImage.Width
        Hauteur_MemoryImage = memoryImage.Height

        Ratio_Image = Hauteur_MemoryImage / Largeur_MemoryImage

        ' A relatively taller image is bounded by height, and a relatively wider one by width.
        If Ratio_Image >= Ratio_Box And Hauteur_MemoryImage > Ratio_H_Box Then
            taux = Ratio_H_Box / Hauteur_MemoryImage
        End If

        If Ratio_Image < Ratio_Box And Largeur_MemoryImage > Ratio_L_Box Then
            taux = Ratio_L_Box / Largeur_MemoryImage
        End If

        Redim_Image = taux

    End Function
End Class
