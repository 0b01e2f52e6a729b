' Login form that prefills the last saved username and checks the entered credentials through the
' user service. On success it saves the username, sets the current user, shows the main form and
' closes itself. Enter and the validate button both run the same check, and a flag tells the
' closing handler whether to exit the whole application.
Imports WelviMex
Imports WelviMex.Services
Imports log4net

Public Class LoginForm1
    ReadOnly _log As ILog = LogManager.GetLogger("LoginForm1")
    ''' <summary>
    ''' True only between a successful login and the FormClosing that its Close raises.
    ''' </summary>
    Private _onclickValidateBtn As Boolean = False

    Private Sub LoginForm1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        CenterToScreen()
        TB_Username.Text = My.Settings.UsernameSave

        If TB_Username.Text.Equals(String.Empty) = True Then
            TB_Username.Focus()
        Else
            TB_Password.Focus()
        End If
    End Sub

    Private Sub LoginForm1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' A close caused by a successful login only resets the flag; any other close, such as the
        ' user dismissing the window, ends the application.
        If _onclickValidateBtn = True Then
            _onclickValidateBtn = False
        Else
            Application.Exit()
        End If
    End Sub

    Private Sub Identification()

        Try
            B_Valider.Focus()

            ' Either field being empty shows a message and returns before the service is called.
            If String.IsNullOrEmpty(TB_Password.Text) Or String.IsNullOrEmpty(TB_Username.Text) Then  'Check if username or password field is empty

                MsgTextBox.Text = My.Resources.Messages.Alert_Mercidesaisirunusernameetunpassword
                Return

            End If
            If ServiceFactory.Instance.CreateUtilisateurService().UserCheck(TB_Username.Text, TB_Password.Text) Then 'Check if user/pass are correct
                B_Valider.Enabled = False

                My.Settings.UsernameSave = TB_Username.Text
                My.Settings.Save()

                Cursor.Current = Cursors.WaitCursor
                ServiceFactory.Instance.CreateUtilisateurService().SetCurrentUser(TB_Username.Text)
                BObjects.SystemUser.CurrentUser = ServiceFactory.Instance.CreateUtilisateurService().CurrentUser
                Cursor.Current = Cursors.Default
                My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Exclamation)
                Form01_appli.Show()
                ' Must be set before Me.Close so that FormClosing does not call Application.Exit.
                _onclickValidateBtn = True

                SplashScreen1.Hide()
                Me.Close()

            Else
                MsgTextBox.Text = My.Resources.Messages.Alert_Motdepasseerrone()
                TB_Password.Focus()  'focus on password field
            End If

        Catch ex As Exception
            ' The button may already be disabled if the failure came after a successful check, so
            ' it is turned back on to allow a retry.
            B_Valider.Enabled = True
            _log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)

        End Try
    End Sub

    Private Sub LoginForm1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles B_Valider.KeyPress, Me.KeyPress
        ' Checking that the button is enabled stops Enter from repeating the login once a success
        ' has disabled it.
        If (e.KeyChar = (ChrW(Keys.Return))) AndAlso (B_Valider.Enabled = True) Then
            Identification()
        End If
    End Sub

    Private Sub B_Valider_Click(sender As Object, e As EventArgs) Handles B_Valider.Click

        Identification()
    End Sub
End Class
