Imports Microsoft.VisualBasic.ApplicationServices
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Services

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Sets the services and the heads going while the splash screen shows their progress.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            ' log4net is configured first, before anything else in startup runs, so messages
            ' logged while the services and heads start are handled by the settings in
            ' log4net.config.
            log4net.Config.XmlConfigurator.Configure(New System.IO.FileInfo("log4net.config"))
            ChangeUICulture(GlobalConfiguration.Instance.Culture)
            ' The first command-line argument is handed to the base services when one is given;
            ' otherwise they get String.Empty.
            ServiceFactory.Instance.CreateBaseServices(If(e.CommandLine.Count > 0, e.CommandLine(0), String.Empty))
            ' ShowProgress is the callback for start-up progress, so each reported value reaches
            ' the splash screen while the heads start.
            HitSystem.Instance.Start(AddressOf ShowProgress)
        End Sub

        ''' <summary>
        ''' Returns True every time, whatever value it is given.
        ''' </summary>
        Private Function ShowProgress(value As Integer) As Boolean
            Dim splash = CType(SplashScreen, SplashScreen1)
            ' Invoke needs a window handle, so progress reported before the splash screen has its
            ' handle is dropped rather than queued.
            If splash.IsHandleCreated Then
                ' Invoke runs the update on the splash screen's own thread, so this callback can
                ' be called from any thread.
                splash.Invoke(Sub()
                                  ' Values above the bar's Maximum are clamped, since
                                  ' ProgressBar.Value throws outside its range; the label still
                                  ' shows the raw figure.
                                  splash.PB_Initialisation.Value = Math.Min(value, splash.PB_Initialisation.Maximum)
                                  splash.InitLabel.Text = value & " %"
                                  splash.Refresh()
                              End Sub)
            End If
            Return True
        End Function
    End Class
End Namespace
