' Shows every user in a grid and drives the add, modify and delete actions on them. Loading the
' form and each successful delete rebuild the grid through DGV_Utilisateurs_DataBind, which
' fetches a fresh user list from the service factory. The modify and remove handlers both read the
' username from the selected row's first cell and pass it to the user service.
Imports WelviMex.Services

''' <summary>
''' IHM qui affiche la liste des utilisateurs.
''' </summary>
Public Class IHM_ListingUtilisateurs
    ''' <summary>
    ''' The logger is used only by the bind method's error handler.
    ''' </summary>
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("IHM_ListingUtilisateurs")
    Private Sub IHM_Utilisateurs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DGV_Utilisateurs_DataBind()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call: it drops the existing columns and data source,
    ''' recreates four read-only columns, then binds. Calling it again therefore never stacks
    ''' duplicate columns.
    ''' </summary>
    Public Sub DGV_Utilisateurs_DataBind()
        Try
            DGV_Utilisateurs.Columns.Clear()
            DGV_Utilisateurs.DataSource = Nothing
            ' With auto-generation off, only the four mapped properties appear, however many the
            ' user objects expose.
            DGV_Utilisateurs.AutoGenerateColumns = False
            DGV_Utilisateurs.ColumnCount = 4
            DGV_Utilisateurs.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DGV_Utilisateurs.AllowUserToAddRows = False
            DGV_Utilisateurs.AllowUserToDeleteRows = False
            DGV_Utilisateurs.AllowUserToOrderColumns = False
            DGV_Utilisateurs.AllowUserToResizeColumns = True
            DGV_Utilisateurs.AllowUserToResizeRows = False
            DGV_Utilisateurs.RowHeadersVisible = False

            ' Column 0 must stay the username column, because the modify and remove handlers read
            ' Cells(0) as the key passed to UserGet and UserDelete.
            DGV_Utilisateurs.Columns(0).HeaderText = My.Resources.Headers.Head_Username
            DGV_Utilisateurs.Columns(0).Name = "username"
            DGV_Utilisateurs.Columns(0).DataPropertyName = "username"
            DGV_Utilisateurs.Columns(0).Resizable = DataGridViewTriState.False
            DGV_Utilisateurs.Columns(0).ReadOnly = True
            DGV_Utilisateurs.Columns(0).DefaultCellStyle.Font = New Font(DGV_Utilisateurs.Font, FontStyle.Bold)

            DGV_Utilisateurs.Columns(1).HeaderText = My.Resources.Headers.Head_Nom
            DGV_Utilisateurs.Columns(1).Name = "Name"
            DGV_Utilisateurs.Columns(1).DataPropertyName = "Nom"
            DGV_Utilisateurs.Columns(1).Resizable = DataGridViewTriState.False
            DGV_Utilisateurs.Columns(1).ReadOnly = True

            DGV_Utilisateurs.Columns(2).HeaderText = My.Resources.Headers.Head_Prenom
            DGV_Utilisateurs.Columns(2).Name = "FirstName"
            DGV_Utilisateurs.Columns(2).DataPropertyName = "Prenom"
            DGV_Utilisateurs.Columns(2).Resizable = DataGridViewTriState.False
            DGV_Utilisateurs.Columns(2).ReadOnly = True

            DGV_Utilisateurs.Columns(3).HeaderText = My.Resources.Headers.Head_Profil
            DGV_Utilisateurs.Columns(3).Name = "profil"
            ' Bound to IdProfil, so the profile column shows the stored id value rather than a
            ' looked-up name.
            DGV_Utilisateurs.Columns(3).DataPropertyName = "IdProfil"
            DGV_Utilisateurs.Columns(3).Resizable = DataGridViewTriState.False
            DGV_Utilisateurs.Columns(3).ReadOnly = True

            ' A copy each time: the grid's position on the service's own list would outlive a deleted user.
            DGV_Utilisateurs.DataSource = ServiceFactory.Instance.CreateUtilisateurService().UsersListGet().ToList()
        Catch ex As Exception
            ' On failure, the data source was already cleared, so the grid shows its headers with
            ' no rows.
            log.Error(ex)
            MsgBox(My.Resources.Messages.Alert_Uneerreurestsurvenuelorsduchargementdesutilisateurs, MsgBoxStyle.Critical)
            Return
        End Try

    End Sub

    Private Sub B_AjouterUtilisateur_Click(sender As Object, e As EventArgs) Handles B_AjouterUtilisateur.Click
        IHM_AjouterUtilisateur.ShowDialog()
    End Sub

    Private Sub Btn_modify_Click(sender As Object, e As EventArgs) Handles Btn_modify.Click
        ' Does nothing without a selected row; MultiSelect is off and FullRowSelect is on, so
        ' SelectedRows(0) is the whole selected row.
        If DGV_Utilisateurs.SelectedRows.Count = 0 Then Return
        ' The user is loaded by username and assigned to the dialog's property before ShowDialog,
        ' so the dialog opens on that user's data.
        IHM_ModifierUtilisateur.SystemUserCourant = ServiceFactory.Instance.CreateUtilisateurService.UserGet(CStr(DGV_Utilisateurs.SelectedRows(0).Cells(0).Value))
        IHM_ModifierUtilisateur.ShowDialog()
    End Sub

    Private Sub Btn_remove_Click(sender As Object, e As EventArgs) Handles Btn_remove.Click
        If DGV_Utilisateurs.SelectedRows.Count = 0 Then Return
        Dim UserName = CStr(DGV_Utilisateurs.SelectedRows(0).Cells(0).Value)
        Dim customBoxResult = MessageBox.Show(UserName & " : " & My.Resources.Messages.Alert_Voulezvousvraimentsupprimerlutilisateur,
                                              "Confirmation",
                                              MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If DialogResult.Yes = customBoxResult Then
            ' Deletion runs only after a Yes answer. A True result rebinds the grid to drop the
            ' row, and False leaves the grid unchanged and shows an error.
            If ServiceFactory.Instance.CreateUtilisateurService.UserDelete(UserName) Then
                DGV_Utilisateurs_DataBind()
            Else
                MessageBox.Show(My.Resources.Messages.Alert_Uneerreurestsurvenuelorsdelasuppressiondelutilisateur, My.Resources.Messages.Alert_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only closes the form; nothing here needs saving.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Me.Close()
    End Sub
End Class
