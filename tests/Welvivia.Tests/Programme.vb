Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its start does, in the temporary home that the test command gives (HOME,
''' XDG_DATA_HOME, Mono's registry): a fresh data folder, the default main window of My.Forms,
''' init_accueil_load, then the window shown.
''' </summary>
Public Module Programme

    ''' <summary>
    ''' At the end of the run the runner unloads the tests' AppDomain, and Mono aborts its threads. Its
    ''' timer thread, aborted while it sorts its timers (Mono's registry, behind GetSetting and
    ''' SaveSetting, starts one at each write), wraps the abort in an InvalidOperationException, and the
    ''' unload never ends. The timers are dropped as the unload begins: that thread has nothing left to
    ''' sort. (A pending write of the registry is made by its key's finalizer.)
    ''' </summary>
    Sub New()
        AddHandler AppDomain.CurrentDomain.DomainUnload,
            Sub()
                Dim planificateur As Type = GetType(Threading.Timer).GetNestedType("Scheduler", BindingFlags.NonPublic)
                Dim instance As Object = planificateur.GetProperty("Instance", BindingFlags.Static Or BindingFlags.Public).GetValue(Nothing)
                SyncLock instance
                    CType(planificateur.GetField("list", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(instance), IList).Clear()
                End SyncLock
            End Sub
    End Sub

    Public ReadOnly Property DossierDonnees As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MesLivres")
        End Get
    End Property

    ''' <summary>The program's default instance of a form (My.Forms.X), as its own code reaches it.</summary>
    Public Function FormParDefaut(Of T As Form)() As T
        Dim monProjet As Type = GetType(Welvivia.Accueil).Assembly.GetType("Welvivia.My.MyProject")
        Dim formes As Object = monProjet.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Return CType(formes.GetType().GetProperty(GetType(T).Name).GetValue(formes), T)
    End Function

    ''' <summary>A fresh start: no data folder, no setting, then the start of Accueil.Main up to the window shown.</summary>
    Public Function Demarrer(Optional premiereActivation As Boolean = False) As Welvivia.Accueil
        If Directory.Exists(DossierDonnees) Then Directory.Delete(DossierDonnees, True)
        Try
            DeleteSetting("RxField")
        Catch ex As ArgumentException
        End Try
        Return Relancer(premiereActivation)
    End Function

    ''' <summary>A start on the data and settings that the last one left.</summary>
    Public Function Relancer(Optional premiereActivation As Boolean = True) As Welvivia.Accueil
        Dim accueil As Welvivia.Accueil = FormParDefaut(Of Welvivia.Accueil)()
        accueil.init_accueil_load()
        ' The first activation asks for a new library; most tests start behind it.
        If Not premiereActivation Then accueil.DEMARRAGE = False
        accueil.Show()
        Attendre()
        Return accueil
    End Function

    ''' <summary>
    ''' Lets the thread's message loop run for a moment, idle passes included, as between two
    ''' actions of a person: the window manager activates the windows, and the program hears of it.
    ''' </summary>
    Public Sub Attendre(Optional millisecondes As Integer = 300)
        ' Mono's DoEvents raises no Idle, and a second message loop on a later thread never ends: the idle pass is raised here.
        Dim fin As Date = Date.Now.AddMilliseconds(millisecondes)
        Do While Date.Now < fin
            Application.DoEvents()
            Application.RaiseIdle(EventArgs.Empty)
            Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Runs a test body on its own STA thread, as a Windows Forms program runs: each thread has its
    ''' own My.Forms, so each test gets fresh windows. The windows are closed afterwards.
    ''' </summary>
    <ThreadStatic> Private Repondues As List(Of Form)

    Public Sub SurFilUI(corps As Action)
        Dim erreur As Exception = Nothing
        Dim fil As New Thread(Sub()
                                  Repondues = New List(Of Form)
                                  Try
                                      corps()
                                  Catch ex As Exception
                                      erreur = ex
                                  Finally
                                      ' Mono gives a dialog the active window as its owner: a dialog left to the finalizer, its owner gone, ends the run.
                                      For Each f As Form In Enumerable.Reverse(Repondues).Concat(Application.OpenForms.Cast(Of Form).ToList())
                                          f.Dispose()
                                      Next
                                  End Try
                              End Sub)
        fil.SetApartmentState(ApartmentState.STA)
        fil.Start()
        If Not fil.Join(TimeSpan.FromSeconds(90)) Then
            fil.Abort()
            Throw New TimeoutException("The test is blocked, most likely by a window nobody answered.")
        End If
        If erreur IsNot Nothing Then Throw New Exception(erreur.Message, erreur)
    End Sub

    ''' <summary>
    ''' Answers the next modal windows (message boxes and dialogs) with the given results, in
    ''' order, as a person would click them: the button that gives that result is clicked. For a
    ''' dialog of the program, avant runs first on it (to fill its fields).
    ''' </summary>
    Public Sub Repondre(ParamArray reponses() As DialogResult)
        RepondreAvec(Nothing, reponses)
    End Sub

    Public Sub RepondreAvec(avant As Action(Of Form), ParamArray reponses() As DialogResult)
        Dim file As New Queue(Of DialogResult)(reponses)
        Dim dejaVu As New HashSet(Of Form)
        Dim minuterie As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler minuterie.Tick, Sub()
                                       ' Mono lists the open windows in the order of their activation: the newest is the one not answered yet.
                                       Dim dialogue As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not dejaVu.Contains(f))
                                       If dialogue Is Nothing OrElse file.Count = 0 OrElse Not dejaVu.Add(dialogue) Then Return
                                       Repondues.Add(dialogue)
                                       Dim voulu As DialogResult = file.Dequeue()
                                       If file.Count = 0 Then minuterie.Stop()
                                       ' Run outside the tick, so that a message box that avant opens is answered by a later tick.
                                       dialogue.BeginInvoke(New Action(Sub()
                                                                           If avant IsNot Nothing AndAlso dialogue.GetType().Assembly Is GetType(Welvivia.Accueil).Assembly Then avant(dialogue)
                                                                           Dim bouton As Button = Boutons(dialogue).FirstOrDefault(Function(b) b.DialogResult = voulu OrElse
                                                                               (voulu = DialogResult.OK AndAlso b.Text.Replace("&", "") = "Open"))
                                                                           If bouton Is Nothing AndAlso voulu = DialogResult.OK Then bouton = TryCast(dialogue.AcceptButton, Button)
                                                                           If bouton IsNot Nothing Then bouton.PerformClick() Else dialogue.DialogResult = voulu
                                                                       End Sub))
                                   End Sub
        minuterie.Start()
    End Sub

    ''' <summary>Answers the next file dialog as a person would (the path typed in its name box, then Open), then the windows after it.</summary>
    Public Sub RepondreFichier(chemin As String, ParamArray ensuite() As DialogResult)
        Dim minuterie As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler minuterie.Tick, Sub()
                                       Dim dialogue As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                       If dialogue Is Nothing Then Return
                                       Dim ouvrir As Button = Boutons(dialogue).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open")
                                       Dim nom As ComboBox = Controles(dialogue).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                       If ouvrir Is Nothing OrElse nom Is Nothing Then Return
                                       minuterie.Stop()
                                       Repondues.Add(dialogue)
                                       dialogue.BeginInvoke(New Action(Sub()
                                                                           nom.Text = chemin
                                                                           Repondre(ensuite)
                                                                           ouvrir.PerformClick()
                                                                       End Sub))
                                   End Sub
        minuterie.Start()
    End Sub

    ''' <summary>The titles of the windows answered so far in this test, in the order they were answered.</summary>
    Public Function TitresRepondus() As String()
        Return Repondues.Select(Function(f) f.Text).ToArray()
    End Function

    ''' <summary>A rule of the database that refuses each change of that kind on Monnaie, as a locked file would ("INSERT" or "UPDATE").</summary>
    Public Sub RefuserLesEcritures(accueil As Welvivia.Accueil, quoi As String)
        Dim connexion = accueil.MonnaieTableAdapter.Connection
        Dim commande = connexion.CreateCommand()
        commande.CommandText = "CREATE TRIGGER refus" & quoi & " BEFORE " & quoi & " ON Monnaie BEGIN SELECT RAISE(ABORT, 'base verrouillée'); END"
        connexion.Open()
        commande.ExecuteNonQuery()
        connexion.Close()
    End Sub

    Private Function Controles(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().Concat(parent.Controls.Cast(Of Control)().SelectMany(Function(c) Controles(c)))
    End Function

    Private Function Boutons(parent As Control) As IEnumerable(Of Button)
        Return parent.Controls.OfType(Of Button)().Concat(parent.Controls.Cast(Of Control)().SelectMany(Function(c) Boutons(c)))
    End Function

    ''' <summary>Records typed through the main window, a title each, each saved.</summary>
    Public Sub EnregistrerFiches(accueil As Welvivia.Accueil, ParamArray titres() As String)
        For Each titre In titres
            accueil.NouvelEnregistrement()
            accueil.TextBoxParticularite.Text = titre
            accueil.SaveEnregistrement()
        Next
    End Sub

    ''' <summary>The records of a library as the program reads them back.</summary>
    Public Function Fiches(accueil As Welvivia.Accueil, bibliotheque As String) As Welvivia.MonnaieDBDataSet.MonnaieDataTable
        Dim table As New Welvivia.MonnaieDBDataSet.MonnaieDataTable()
        Dim adaptateur As New Welvivia.MonnaieDBDataSetTableAdapters.MonnaieTableAdapter()
        adaptateur.Connection.ConnectionString = accueil.CNXSTRING
        adaptateur.FillByCOLLECTYPE(table, bibliotheque)
        Return table
    End Function
End Module
