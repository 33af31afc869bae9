''' <summary>
''' Open a library. AppelTextBoxWelviviaCourante is set when the call comes from the library name
''' box of the main window.
''' </summary>
Public Class OuvrirCollection
    Inherits System.Windows.Forms.Form

    Public AppelTextBoxWelviviaCourante As Boolean

End Class
