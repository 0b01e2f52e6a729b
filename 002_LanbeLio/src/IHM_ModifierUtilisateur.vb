Option Compare Text
Imports WelviMex.BObjects
Imports WelviMex.Services
Public Class IHM_ModifierUtilisateur
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("IHM_ModifierUtilisateur")

    ''' <summary>
    ''' Holds the user being edited; it must be assigned through SystemUserCourant before the form
    ''' loads, otherwise Load leaves every field empty and the Username lookup in B_Valider_Click
    ''' throws, which its Catch then shows.
    ''' </summary>
    Private _systemUser As SystemUser = Nothing

    Public Property SystemUserCourant As SystemUser
        Get
            Return _systemUser
        End Get
        Set(value As SystemUser)
            _systemUser = value
        End Set
    End Property


    ''' <summary>
    ''' Fills the fields from the current user and clears the profile list before adding exactly
    ''' three choices, so repeated loads never duplicate items.
    ''' </summary>
    Private Sub IHM_Consulter_Utilisateur_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _systemUser IsNot Nothing Then
            TB_Nom.Text = _systemUser.Nom
            TB_Prenom.Text = _systemUser.Prenom
            TB_Password.Text = _systemUser.Password
            TB_Confirmation.Text = _systemUser.Password
            TB_Username.Text = _systemUser.Username
            CB_Profil.Items.Clear()
            CB_Profil.Items.Add(SystemUser.CLINICAL)
            CB_Profil.Items.Add(SystemUser.QA)
            CB_Profil.Items.Add(SystemUser.MAINTENANCE)
            ' Selection matches an existing item by value; if the trimmed profile id is none of
            ' the three constants, nothing is selected and SelectedIndex stays -1, which
            ' B_Valider_Click then rejects.
            CB_Profil.SelectedItem = _systemUser.IdProfil.Trim
        End If
    End Sub

    Private Sub B_Annuler_Click(sender As Object, e As EventArgs) Handles B_Annuler.Click
        Try
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("B_Annuler_Click: {0}", ex.Message)
            MessageBox.Show(ex.Message, "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order and only the first failing one is reported, with focus moved to that
    ''' field; the save runs only when all of them pass.
    ''' </summary>
    Private Sub B_Valider_Click(sender As Object, e As EventArgs) Handles B_Valider.Click
        Try
            If CB_Profil.SelectedIndex < 0 Then
                MessageBox.Show(My.Resources.Messages.Alert_Mercideselectionnerunprofil, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CB_Profil.Focus()
            ElseIf TB_Password.Text = String.Empty Then
                MessageBox.Show(My.Resources.Messages.Alert_Mercidesaisirlemotdepassedelutilisateur, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Password.Focus()
            ElseIf TB_Confirmation.Text = String.Empty Then
                MessageBox.Show(My.Resources.Messages.Alert_Mercidesaisirlaconfirmationdumotdepassedelutilisateur, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Confirmation.Focus()
            ElseIf Not TB_Password.Text.Equals(TB_Confirmation.Text) Then
                MessageBox.Show(My.Resources.Messages.Alert_Lesdeuxmotsdepassesnecorrespondentpas, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Password.Focus()
            ElseIf TB_Username.Text = String.Empty Then
                MessageBox.Show(My.Resources.Messages.Alert_Mercidesaisirleusernamedelutilisateur, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TB_Username.Focus()
            Else
                ' The stored username identifies the record to update, while TB_Username supplies
                ' the possibly changed new value.
                Dim resultatModification As Boolean = ServiceFactory.Instance.CreateUtilisateurService.UserModify(SystemUserCourant.Username, TB_Nom.Text, TB_Prenom.Text, TB_Password.Text, TB_Username.Text, CB_Profil.SelectedItem.ToString)

                If resultatModification = True Then
                    ' Rebinds the listing grid so it shows the saved changes; the form closes
                    ' whether or not the update succeeded.
                    IHM_ListingUtilisateurs.DGV_Utilisateurs_DataBind()
                Else
                    MessageBox.Show(My.Resources.Messages.Alert_Uneerreurestsurvenuelorsdelamodificationdelutilisateur, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                Me.Close()
            End If
        Catch ex As Exception
            log.ErrorFormat("B_Valider_Click: {0}", ex.Message)
            MessageBox.Show(ex.Message, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
