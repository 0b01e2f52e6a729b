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
