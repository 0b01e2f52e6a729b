' Lets the user pick a TPS source and one of its files, then parses that file into an RtPlan
' exposed through ParsedSeance. Choosing a source clears the chosen file name and reloads the file
' list, and selecting a row stores its text as the file name. Opening reads the bytes from the
' selected source and hands them to Traiter_Direct, which sets ParsedSeance only when the patient
' has both a TpsId and a Name. The file list stays empty until the Shown event sets isCreated.
' Ouvrir_Direct and Ouvrir_StaticPhantom parse a file without any user selection.
Option Compare Text

Imports System.Windows.Forms
Imports WelviMex
Imports log4net

Public Class IHM_ImportationSelectionFichier
    Private selectedSource As TPS.ITpsSource
    Private selectedFilename As String
    Private ReadOnly log As ILog = LogManager.GetLogger("IHM_ImportationSelectionFichier")
    ''' <summary>
    ''' Stays False until Shown, so the SelectedIndexChanged and CheckedChanged events raised while
    ''' Load sets up the controls only clear the list and do not query a source.
    ''' </summary>
    Private isCreated As Boolean = False

    ''' <summary>
    ''' Remains Nothing unless Traiter_Direct accepted a plan, so a caller can test it after the
    ''' dialog closes to know whether anything was imported.
    ''' </summary>
    Public Property ParsedSeance As BObjects.RtPlan = Nothing

    Private Sub IHM_ImportationSource_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.LBox_TPS.DataSource = Hardware.HitSystem.Instance.TpsSources
        Me.LBox_TPS.DisplayMember = "Name"
        ' A stored index that no longer exists falls back to the first source, e.g. a saved 3 with
        ' two sources configured gives 0.
        If My.Settings.TpsSourceIndex >= Hardware.HitSystem.Instance.TpsSources.Count Then
            Me.LBox_TPS.SelectedIndex = 0
        Else
            Me.LBox_TPS.SelectedIndex = My.Settings.TpsSourceIndex
        End If
        ' When the value differs, this raises CheckedChanged, which re-saves the setting but loads
        ' no files before Shown.
        Me.CBox_AllFiles.Checked = My.Settings.TpsAllFiles
    End Sub

    Private Sub LBox_TPS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBox_TPS.SelectedIndexChanged
        Dim list As ListBox = CType(sender, ListBox)
        Me.selectedSource = CType(list.SelectedItem, TPS.ITpsSource)
        ' Clearing the file name means Open cannot reuse a name chosen under the previous source.
        Me.selectedFilename = String.Empty
        Me.TB_Source.Text = Me.selectedSource.SourceDefinition.SourceName
        Me.TB_Fichier.Text = Me.selectedFilename
        Try
            Me.RefreshFileList(Me.selectedSource)
        Catch ex As Exception
            log.ErrorFormat("LBox_TPS_SelectedIndexChanged: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub LV_TpsFiles_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles LV_TpsFiles.ItemSelectionChanged
        ' This event also fires when the previous row is deselected, so the name is cleared on
        ' deselection and only ever holds the currently selected row.
        Me.selectedFilename = If(e.IsSelected, e.Item.Text, String.Empty)
        Me.TB_Fichier.Text = Me.selectedFilename
    End Sub

    Private Sub BT_Annuler_Click(sender As Object, e As EventArgs) Handles BT_Annuler.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Parses the bytes through the TPS service and replaces a Nothing Comment or FirstName with an
    ''' empty string. A parse failure is logged, reported and closes the form.
    ''' </summary>
    Private Sub Traiter_Direct(ByVal ContenuFichierTps As Byte(), ByVal SrcDef As TPS.TpsSourceDefinition)
        Try
            Dim seance As BObjects.RtPlan = Services.ServiceFactory.Instance.CreateTpsService().ParseFichierTps(ContenuFichierTps, SrcDef)
            If seance.Comment Is Nothing Then seance.Comment = String.Empty
            If seance.PlanPatient.FirstName Is Nothing Then seance.PlanPatient.FirstName = String.Empty

            ' In VB a Nothing string compares equal to String.Empty, so the right-hand test alone
            ' already rejects both a missing and an empty id.
            If seance.PlanPatient.TpsId IsNot Nothing And seance.PlanPatient.TpsId <> String.Empty Then


                            'on vérifie qu'un patient existe pour afficher la fiche du patient
                If (seance.PlanPatient.Name IsNot Nothing And seance.PlanPatient.Name <> String.Empty) Then
                    ParsedSeance = seance
                Else
                    MsgBox(My.Resources.Messages.Alert_Aucunnomtpspatient, MsgBoxStyle.ApplicationModal)

                End If
            Else
                MsgBox(My.Resources.Messages.Alert_Aucunidtpspatient, MsgBoxStyle.ApplicationModal)
            End If
        Catch ex As Exception
            Me.log.Error(ex)
            MsgBox(My.Resources.Messages.Alert_Uneerreurestsurvenuependantlimport & System.Environment.NewLine & ex.Message, MsgBoxStyle.Critical)
            Me.Close()
        End Try
    End Sub

    Private Sub BT_Ouvrir_Click(sender As Object, e As EventArgs) Handles BT_Ouvrir.Click
        If Not String.IsNullOrEmpty(Me.selectedFilename) Then
            Try
                ' Traiter_Direct handles its own parse errors, so this Catch covers failures in
                ' RetrieveFile and in saving settings. The source index is saved only after
                ' processing returns.
                Me.Traiter_Direct(Me.selectedSource.RetrieveFile(Me.selectedFilename), Me.selectedSource.SourceDefinition)
                My.Settings.TpsSourceIndex = Me.LBox_TPS.SelectedIndex
                My.Settings.Save()
                Me.Close()
            Catch ex As Exception
                log.ErrorFormat("BT_Ouvrir_Click: {0}", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
                Me.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Always reads from the first configured source, ignoring the list selection, and leaves the
    ''' form open.
    ''' </summary>
    Public Sub Ouvrir_Direct(ByVal fileName As String)
        If Not String.IsNullOrEmpty(fileName) Then
            Try
                Me.selectedSource = Hardware.HitSystem.Instance.TpsSources.First()
                Me.Traiter_Direct(Me.selectedSource.RetrieveFile(fileName), Me.selectedSource.SourceDefinition)
            Catch ex As Exception
                Me.log.ErrorFormat("Ouvrir_Direct: {0}", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            End Try
        End If
    End Sub

    Public Sub Ouvrir_StaticPhantom()
        Try
            Dim sourceDef As TPS.TpsSourceDefinition = New TPS.TpsSourceDefinition
            ' The path is relative to the current working directory, and a default source
            ' definition is used.
            Me.Traiter_Direct(My.Computer.FileSystem.ReadAllBytes("Config/StaticPhantom.txt"), sourceDef)
        Catch ex As Exception
            log.ErrorFormat("Ouvrir_StaticPhantom: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub BT_Refresh_Click(sender As Object, e As EventArgs) Handles BT_Refresh.Click
        Try
            Me.RefreshFileList(Me.selectedSource)
        Catch ex As Exception
            Me.log.ErrorFormat("Refresh_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub RefreshFileList(ByVal source As TPS.ITpsSource)
        Me.LV_TpsFiles.Items.Clear()
        If Me.isCreated = True Then
            ' Each file becomes one row whose columns are name, modification date and size, in
            ' that order.
            Dim fileList As IList(Of TPS.TpsFileInfo) = source.GetFileList(Me.CBox_AllFiles.CheckState)
            For Each tpsFile As TPS.TpsFileInfo In fileList
                Dim item As ListViewItem = New ListViewItem
                item.Text = tpsFile.Filename
                item.SubItems.Add(tpsFile.LastModificationDate.ToString)
                item.SubItems.Add(tpsFile.Size.ToString)
                Me.LV_TpsFiles.Items.Add(item)
            Next
        End If
    End Sub

    Private Sub LV_TpsFiles_DoubleClick(sender As Object, e As EventArgs) Handles LV_TpsFiles.DoubleClick
        ' Double-clicking a row follows the same open path as the Open button.
        Me.BT_Ouvrir_Click(sender, e)
    End Sub

    Private Sub CBox_AllFiles_CheckedChanged(sender As Object, e As EventArgs) Handles CBox_AllFiles.CheckedChanged
        ' The setting is saved before the refresh, so it persists even if listing the files fails.
        My.Settings.TpsAllFiles = CBox_AllFiles.CheckState
        My.Settings.Save()
        Try
            Me.RefreshFileList(Me.selectedSource)
        Catch ex As Exception
            Me.log.ErrorFormat("AllFiles_Changed: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub Dialog_onshow(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' The flag must be set before the refresh, otherwise this first listing would also be
            ' skipped.
            Me.isCreated = True
            Me.RefreshFileList(Me.selectedSource)
        Catch ex As Exception
            Me.log.ErrorFormat("Refresh_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

End Class
