' Lets an operator add a user account. On load it fills the profile list, and on validation it
' checks the inputs in a fixed order before asking the user service to add the account. The first
' failed check shows a warning, focuses that field and stops; a successful add closes the form and
' rebinds the user listing grid.
Option Compare Text

Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports log4net
Imports WelviMex.BObjects.SystemUser
Imports WelviMex.Services
Imports LanbeLio.My.Resources

Public Class IHM_AjouterUtilisateur

    ''' <summary>
    ''' To log Event
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger("IHM_AjouterUtilisateur")

    Private Sub IHM_AjouterUtilisateur_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clearing first makes the list hold exactly these three profiles, and the selected
        ' profile's text is later passed to UserAdd.
        CB_Profil.Items.Clear()
        CB_Profil.Items.Add(CLINICAL)
        CB_Profil.Items.Add(QA)
        CB_Profil.Items.Add(MAINTENANCE)

        For Each ctrl As Control In Me.Controls
            Dim tb As TextBox = TryCast(ctrl, TextBox)
            If tb IsNot Nothing Then
                tb.Text = ""
            End If
        Next

    End Sub

    ''' Valide la saisie d'un utilisateur dans la base de données et fait les vérifications associées
    Private Sub B_Valider_Click(sender As Object, e As EventArgs) Handles B_Valider.Click

        Try
            ' Checks run in this order, so with neither a profile nor a password only the profile
            ' warning appears; Nom and Prenom are never checked and may reach UserAdd empty.
            If CB_Profil.SelectedIndex < 0 Then
                MessageBox.Show(Messages.Alert_Mercideselectionnerunprofil,
                                Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CB_Profil.Focus()

            ElseIf TB_Password.Text = String.Empty Then
                MessageBox.Show(Messages.Alert_Mercidesaisirlemotdepassedelutilisateur,
                                Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Password.Focus()

            ElseIf TB_Confirmation.Text = String.Empty Then
                MessageBox.Show(Messages.Alert_Mercidesaisirlaconfirmationdumotdepassedelutilisateur,
                                Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Confirmation.Focus()

            ElseIf Not TB_Password.Text.Equals(TB_Confirmation.Text) Then
                MessageBox.Show(Messages.Alert_Lesdeuxmotsdepassesnecorrespondentpas,
                                Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Password.Focus()

            ElseIf TB_Username.Text = String.Empty Then
                MessageBox.Show(Messages.Alert_Mercidesaisirleusernamedelutilisateur,
                               Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Username.Focus()

            ElseIf _
                ServiceFactory.Instance().CreateUtilisateurService() _
                              .UserAdd(TB_Nom.Text, TB_Prenom.Text, TB_Password.Text, TB_Username.Text, CB_Profil.SelectedItem.ToString) Then
                Me.Close()
                IHM_ListingUtilisateurs.DGV_Utilisateurs_DataBind()
            Else
                MessageBox.Show(Messages.Alert_Uneerreurestsurvenuelorsdelajoutdelutilisateur,
                    Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ' Any exception from the checks or the service is logged with its message only, then
            ' shown to the user.
            log.ErrorFormat("B_Valider_Click: {0}", ex.Message)
            MessageBox.Show(ex.Message, Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
