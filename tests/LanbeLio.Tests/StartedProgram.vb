Imports WelviMex.Hardware
Imports WelviMex.Services

''' <summary>
''' The program's start as its Startup handler does it, on the shipped Config and the simulated drives.
''' </summary>
Public Class StartedProgram
    Public Sub New()
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        ServiceFactory.Instance.CreateBaseServices(String.Empty)
        HitSystem.Instance.Start(Nothing)
    End Sub

    ''' <summary>
    ''' Signs in through the login form and returns the main window it shows.
    ''' </summary>
    Public Shared Function SignIn(user As String, password As String) As Form01_appli
        Dim login As New LoginForm1()
        login.Show()
        login.TB_Username.Text = user
        login.TB_Password.Text = password
        login.B_Valider.PerformClick()
        Application.DoEvents()
        Return LanbeLio.My.MyProject.Forms.Form01_appli
    End Function
End Class

<CollectionDefinition("started program")>
Public Class StartedProgramCollection
    Implements ICollectionFixture(Of StartedProgram)
End Class

''' <summary>
''' Closes each modal dialog the screens show, as No/Cancel or, with answerYes, as Yes (OK for a
''' one-button box), so that a test never blocks on one. It counts them with their titles, and
''' Texts keeps each message box's text (Mono's private field; Nothing for other dialogs).
''' </summary>
Public Class DialogCloser
    Implements IDisposable
    Public Shown As Integer
    Public ReadOnly Titles As New List(Of String)
    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly timer As New Timer With {.Interval = 50}
    Public Sub New(Optional answerYes As Boolean = False)
        AddHandler timer.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       Shown += 1
                                       Titles.Add(f.Text)
                                       Texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                       If answerYes Then
                                           f.DialogResult = If(f.Controls.OfType(Of Button)().Count() > 1, DialogResult.Yes, DialogResult.OK)
                                       Else
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
