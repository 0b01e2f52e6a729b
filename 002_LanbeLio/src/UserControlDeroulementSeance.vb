' Drives a treatment-session screen. It shows the session's fields and their positions as a
' checkable tree, and it keeps the service's list of positions to process in step with the checked
' points. It also starts automatic, semi-automatic, stop, reset and quit actions on the
' deroulement service. The service receives this control's small display methods as callbacks,
' which it uses to enable button groups, highlight the current point, pump messages and add rows
' to the DGV_Journal log. Positions are numbered in tree order when the tree is built, and the
' highlight callback matches on that numbering. Action handlers place their work between
' SetupAction and TeardownAction, so surveillance is stopped during motion and restarted
' afterwards, even on error.
Imports System.Globalization
Imports ZalvariaUtil
Imports WelviMex
Imports WelviMex.BObjects
Imports WelviMex.Services
Imports WelviMex.Hardware
Imports log4net
Imports System.Threading

''' <summary>
''' Controle Panel Deroulement Séance
''' </summary>
''' <remarks></remarks>
Public Class UserControlDeroulementSeance
    Inherits UserControl

    ''' <summary>
    ''' Logger shared by all instances; exceptions caught in the handlers are written here before
    ''' being shown in a message box.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(UserControlDeroulementSeance))

    ''' <summary>
    ''' Session shown by this control; set by the constructor and read during Load to fill the
    ''' labels and build the tree.
    ''' </summary>
    Dim seance As RtPlan
    Dim myPos As Position

    ''' <summary>
    ''' Service holding the session state (current patient, points to process, processed points) and
    ''' running the positioning sequences; it is created in the constructor, so it exists before
    ''' Load runs.
    ''' </summary>
    Private deroulementSeanceService As IVirtualSimulationService

    Dim Couleur As System.Drawing.Color
    ' ToolTip Fiche Patient
    Private toolTipFichePatient As ToolTip

    ' ToolTip Quitter
    Private tooltipQuitter As ToolTip

    ''' <summary>
    ''' Walks every point node in the same order Load numbered them, so the counter NoPoint equals
    ''' each point's PositionId. The matching node is coloured, scrolled into view and selected, and
    ''' every other point is reset to Color.Empty. Example: with two fields of 2 and 3 points,
    ''' PositionId 3 is the second point of the second field. couleur must hold a value whenever a
    ''' node matches, since .Value is read there.
    ''' </summary>
    Private Sub ColorTreeNodeForPositionInvok(ByVal position As Position, ByVal couleur As Color?)

        Dim NoPoint As Integer = 0
        For Each treeNode As TreeNode In ChampsTreeView.Nodes
            For Each childNode As TreeNode In treeNode.Nodes
                If NoPoint = position.PositionId Then
                    childNode.BackColor = couleur.Value
                    childNode.EnsureVisible()
                    ChampsTreeView.SelectedNode = childNode
                Else
                    childNode.BackColor = Color.Empty
                End If
                NoPoint += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Callback handed to the service; it calls the worker directly, on whichever thread invokes
    ''' it.
    ''' </summary>
    Private Sub ColorTreeNodeForPosition(ByVal position As Position, ByVal couleur As Color?)
        ColorTreeNodeForPositionInvok(position, couleur)
    End Sub

    ''' <summary>
    ''' Callback passed to the service so pending window messages such as clicks and repaints are
    ''' processed during a sequence; it always returns False.
    ''' </summary>
    Private Function RefreshPage() As Boolean
        Application.DoEvents()
        Return False
    End Function

    Private nullString As String = "---"

    ''' <summary>
    ''' Permet d'afficher un nombre avec un point séparateur pour la partie décimale
    ''' </summary>
    ''' <param name="value">Numbre à afficher</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getFormattedDecimal(ByVal value As Double) As String
        ' Uses the configured coordinate pattern with nfi, so the decimal separator is '.' and no
        ' group separator appears, whatever the user's culture.
        Return value.ToString(GlobalConfiguration.Instance.CoordinatesFormat, nfi)
    End Function

    ''' <summary>
    ''' Writable copy of the invariant number format: InvariantCulture's own NumberFormat is
    ''' read-only, so the constructor could not clear its group separator without this Clone.
    ''' </summary>
    Private nfi As NumberFormatInfo = CType(CultureInfo.InvariantCulture.NumberFormat.Clone(), NumberFormatInfo)
    ''' <summary>
    ''' Movement service used for the AxisNotOnLine marker in journal rows and for the return to
    ''' origin in Quitter_Click.
    ''' </summary>
    Private DeplacementService As IDeplacementService = ServiceFactory.Instance.GetDeplacementService()


    ''' <summary>
    ''' Appends one journal row with the time as HH:mm:ss, the event type, and X/Y/Z coordinates;
    ''' the coordinate cells stay empty when posCurrent is Nothing.
    ''' </summary>
    Private Sub AfficheTextToJournalInvok(ByVal posDate As DateTime, ByVal posType As String, ByVal posCurrent As Position)

        'Ajouter ligne avec date initialisée
        Dim newLigneInfo As New DataGridViewRow
        If posCurrent Is Nothing Then
            newLigneInfo.CreateCells(DGV_Journal, posDate.ToString("HH:mm:ss"), posType, Nothing, Nothing, Nothing)
        Else
            newLigneInfo.CreateCells(DGV_Journal, posDate.ToString("HH:mm:ss"), posType, getFormattedDecimal(posCurrent.XCoordinate), getFormattedDecimal(posCurrent.YCoordinate), getFormattedDecimal(posCurrent.ZCoordinate))
        End If
        DGV_Journal.Rows.Add(newLigneInfo)
        DGV_Journal.ClearSelection()
        ' Scrolls so the newest row, always the last one, stays visible.
        DGV_Journal.FirstDisplayedScrollingRowIndex = DGV_Journal.RowCount - 1
    End Sub

    ''' <summary>
    ''' Appends a row in the given colour showing the displacement actually obtained; any axis equal
    ''' to DeplacementService.AxisNotOnLine is shown as *** instead of a number.
    ''' </summary>
    Private Sub afficheDeplacementObtenuInvok(ByVal posDate As DateTime, ByVal posType As String, ByVal deplacementObtenu As Position, ByVal couleur As Color)

        Dim newLigneInfo As New DataGridViewRow
        newLigneInfo.DefaultCellStyle.BackColor = couleur
        Dim xDeplObteString = nullString
        Dim yDeplObteString = nullString
        Dim zDeplObteString = nullString
        If deplacementObtenu.XCoordinate = DeplacementService.AxisNotOnLine Then
            xDeplObteString = "***"
        Else
            xDeplObteString = getFormattedDecimal(deplacementObtenu.XCoordinate)
        End If

        If deplacementObtenu.YCoordinate = DeplacementService.AxisNotOnLine Then
            yDeplObteString = "***"
        Else
            yDeplObteString = getFormattedDecimal(deplacementObtenu.YCoordinate)
        End If

        If deplacementObtenu.ZCoordinate = DeplacementService.AxisNotOnLine Then
            zDeplObteString = "***"
        Else
            zDeplObteString = getFormattedDecimal(deplacementObtenu.ZCoordinate)
        End If

        newLigneInfo.CreateCells(DGV_Journal, posDate.ToString("HH:mm:ss"), posType, xDeplObteString, yDeplObteString, zDeplObteString)
        DGV_Journal.Rows.Add(newLigneInfo)
        DGV_Journal.ClearSelection()
        DGV_Journal.FirstDisplayedScrollingRowIndex = DGV_Journal.RowCount - 1
        ' Repaints at once so the row appears while the sequence is still running.
        Refresh()
    End Sub 'afficheDeplacementObtenu

    ''' <summary>
    ''' Runs the worker through Control.Invoke, which executes it on the control's UI thread and
    ''' waits for it to finish, so the service may call this from another thread.
    ''' </summary>
    Private Sub AfficheTextToJournal(ByVal posDate As DateTime, ByVal posType As String, ByVal posCurrent As Position)
        Invoke(New AfficheTextToJournalDelegate(AddressOf AfficheTextToJournalInvok), posDate, posType, posCurrent)
    End Sub

    ''' <summary>
    ''' Same marshalling through Invoke as AfficheTextToJournal.
    ''' </summary>
    Private Sub afficheDeplacementObtenu(ByVal posDate As DateTime, ByVal posType As String, ByVal posCurrent As Position, ByVal couleur As Color)
        Invoke(New AfficheDeplacementObtenuDelegate(AddressOf afficheDeplacementObtenuInvok), posDate, posType, posCurrent, couleur)
    End Sub 'afficheDeplacementObtenu

    ''' <summary>
    ''' Callback through which the service sets the semi-automatic Next, Previous and Start buttons.
    ''' </summary>
    Private Sub AfficherBouttonZoneSemiAutomatiqueInvok(ByVal butNext As Boolean, ByVal butPrec As Boolean, ByVal butDemarrer As Boolean)
        B_Suivant.Enabled = butNext
        B_Precedent.Enabled = butPrec
        B_DemarrerSemiAutomatique.Enabled = butDemarrer
    End Sub

    Private Sub AfficherBouttonZoneSemiAutomatique(ByVal butNext As Boolean, ByVal butPrec As Boolean, ByVal butDemarrer As Boolean)
        AfficherBouttonZoneSemiAutomatiqueInvok(butNext, butPrec, butDemarrer)
    End Sub


    ''' <summary>
    ''' Applies the service's enable flags to the automatic group, the semi-automatic group and the
    ''' points tree.
    ''' </summary>
    Private Sub AfficheBouttonInvoke(ByVal boolSemiAutomatique As Boolean, ByVal boolManuelle As Boolean, ByVal boolAutomatique As Boolean, ByVal menuEcranPrincipal As Boolean, ByVal boolSablier As Boolean, ByVal boolChampTreeView As Boolean)
        GB_Automatique.Enabled = boolAutomatique
        GB_SemiAutomatique.Enabled = boolSemiAutomatique
        ChampsTreeView.Enabled = boolChampTreeView
    End Sub

    Private Sub AfficheBoutton(ByVal boolSemiAutomatique As Boolean, ByVal boolManuelle As Boolean, ByVal boolAutomatique As Boolean, ByVal menuEcranPrincipal As Boolean, ByVal boolSablier As Boolean, ByVal boolChampsTreeView As Boolean)
        AfficheBouttonInvoke(boolSemiAutomatique, boolManuelle, boolAutomatique, menuEcranPrincipal, boolSablier, boolChampsTreeView)
    End Sub

    ''' <summary>
    ''' Creation de la TreeView des champs et des points
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeroulementSeanceLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load


        Try
            ' Starts from an empty selection; it is refilled from the checked nodes once the tree
            ' is built.
            deroulementSeanceService.ListePointATraiter.Clear()

            ' Instanciation du tooltip Quiter
            Me.tooltipQuitter = New ToolTip
            Me.toolTipFichePatient = New ToolTip

            ' Configuration du tooltip Quitter
            Me.tooltipQuitter.SetToolTip(Me.Quitter, My.Resources.Messages.Alert_TooltipQuiter)
            Me.Lbl_SessionDate.Text = Me.seance.PlanDate.ToString
            Me.Lbl_sessionComment.Text = Me.seance.Comment

            ' Each interval chosen in UcTimer is stored in My.Settings.TPSTimer, which
            ' B_DemarrerAutomatique_Click reads as the interval.
            AddHandler UcTimer.SetTimerValue, AddressOf getTimerValue

            ' Lecture du temps de deroulement a partir des paramètres
            Dim temps = My.Settings.TPSTimer

            ' Highlights the button matching the stored interval; 1 and any value not listed both
            ' highlight B_25.
            Select Case temps
                Case 1
                    UcTimer.B_25.FlatStyle = FlatStyle.Flat
                Case 2
                    UcTimer.Bt_2.FlatStyle = FlatStyle.Flat
                Case 5
                    UcTimer.Bt_5.FlatStyle = FlatStyle.Flat
                Case 10
                    UcTimer.Bt_10.FlatStyle = FlatStyle.Flat
                Case 15
                    UcTimer.Bt_15.FlatStyle = FlatStyle.Flat
                Case 20
                    UcTimer.Bt_20.FlatStyle = FlatStyle.Flat
                Case 30
                    UcTimer.B_30.FlatStyle = FlatStyle.Flat
                Case Else
                    UcTimer.B_25.FlatStyle = FlatStyle.Flat
            End Select

            Lbl_lastnameValue.Text = deroulementSeanceService.PatientCourant.Name
            Lbl_firstnameValue.Text = deroulementSeanceService.PatientCourant.FirstName
            Lbl_idTpsValue.Text = deroulementSeanceService.PatientCourant.TpsId
            Lbl_referentiel.Text = (HitSystem.Instance.CoordinateSystem)

            ChampsTreeView.CheckBoxes = True 'Ajout de CheckBoxe à la vue arborescente
            ' Running number given to each position in tree order; ColorTreeNodeForPositionInvok
            ' relies on this numbering to find a point's node.
            Dim nodePosId = 0

            For Each field As Field In Me.seance.FieldsList
                Dim noeudChamps As New TreeNode(String.Format("{0}   {1}", field.Comment, field.TpsId))
                ' Field and point nodes keep their business object in Tag; selectedPosRegister
                ' reads the Position back from it.
                noeudChamps.Tag = field
                noeudChamps.Expand()

                For Each pos As Position In field.Positions
                    ' Overwrites PositionId with the running index, whatever value it held before.
                    pos.PositionId = nodePosId
                    nodePosId += 1
                    ' Only the displayed text uses coordinates transformed into the current
                    ' coordinate system; the Tag keeps the untransformed position.
                    Dim posAx = pos.Transform(HitSystem.Instance.CoordinateSystem)
                    ' Builds a format string whose precision and column width come from the
                    ' configured decimal count. Example: with 2 decimals it yields ' {0,7:N2}
                    ' {1,7:N2}  {2,7:N2}    {3}', so 12.3456 shows as '  12.35', right-aligned in
                    ' 7 characters.
                    Dim formatNode As String = String.Format(" {{0,{1}:N{0}}}  {{1,{1}:N{0}}}  {{2,{1}:N{0}}}    {{3}}", GlobalConfiguration.Instance.CoordinatesDecimals, 5 + GlobalConfiguration.Instance.CoordinatesDecimals)
                    ' Formatted with nfi, so N uses '.' and no thousands separator.
                    Dim noeudPoint As New TreeNode(String.Format(nfi, formatNode, posAx.XCoordinate, posAx.YCoordinate, posAx.ZCoordinate, posAx.Comment))
                    noeudPoint.Tag = pos
                    ' Every point and field starts checked, so by default the whole session is
                    ' processed.
                    noeudPoint.Checked = True
                    noeudChamps.Nodes.Add(noeudPoint)
                Next
                noeudChamps.Checked = True
                ChampsTreeView.Nodes.Add(noeudChamps)

            Next

            ' Fills ListePointATraiter from the checked points once the whole tree exists.
            selectedPosRegister()
            If ChampsTreeView.Nodes.Count > 0 Then
                ChampsTreeView.Nodes(0).EnsureVisible()
            End If

            ' Boutons précédent et suivant désactivés
            B_Precedent.Enabled = False
            B_Suivant.Enabled = False

        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

    ''' <summary>
    ''' réccurance d'un noeud qui ses ses fils sont coché
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub trv_OnDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles ChampsTreeView.NodeMouseDoubleClick
        Try
            Dim treeN As TreeNode = e.Node 'Recuperer le noeud

            ' Only a field node, one with children, reacts. Its children take the opposite of the
            ' field's current check state: checked children turn red and unchecked ones return to
            ' the default colour. The field itself is toggled afterwards.
            If Not treeN.Nodes.Count.Equals(0) Then 'Noeud avec fils
                For Each chilNode As TreeNode In treeN.Nodes 'Parcourir les fils
                    If treeN.Checked Then 'Parent est coché
                        chilNode.Checked = False
                        ' A new Color equals Color.Empty, the tree's default text colour.
                        chilNode.ForeColor = New System.Drawing.Color
                    Else 'Parent non coché
                        chilNode.Checked = True
                        chilNode.ForeColor = System.Drawing.Color.Red
                    End If
                Next
                If treeN.Checked Then 'Décocher parent
                    ' These changes made in code raise AfterCheck with an Unknown action, so
                    ' trv_OnAfterCheck does not cascade them again but still re-registers the
                    ' selection.
                    treeN.Checked = False
                Else 'Cocher parent
                    treeN.Checked = True
                End If

            End If
            Refresh()

        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sélection des points pour le positionnement
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub selectedPosRegister()

        ' Rebuilds the list from scratch in tree order, taking only point nodes; a field's own
        ' check state is never read, only its children's.
        deroulementSeanceService.ListePointATraiter.Clear()
        For Each rootNode As TreeNode In ChampsTreeView.Nodes
            For Each childNode As TreeNode In rootNode.Nodes
                If childNode.Checked Then
                    deroulementSeanceService.ListePointATraiter.Add(CType(childNode.Tag, Position))
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Cocher l'ensemble de points de la meme descendance
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub trv_OnAfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles ChampsTreeView.AfterCheck
        Dim treeN As TreeNode = e.Node

        ' Only user changes made by mouse or keyboard cascade to the children. Changes made in
        ' code arrive with TreeViewAction.Unknown and are not cascaded, which keeps the child
        ' assignments below from recursing.
        If Not e.Action.Equals(TreeViewAction.Unknown) Then
            For Each chilNode As TreeNode In treeN.Nodes
                chilNode.Checked = treeN.Checked
            Next
        End If

        ' Runs on every check change, including each child set above, so the service's list always
        ' mirrors the tree.
        selectedPosRegister()
        Refresh()
    End Sub

    ''' <summary>
    ''' Surveillance - Temperature - Humidite
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupAction()
        ' Paired with TeardownAction in the handlers' Finally blocks: shows a wait cursor, blocks
        ' Quitter and stops Form01_appli's surveillance during motion.
        Cursor = Cursors.WaitCursor
        Quitter.Enabled = False
        Form01_appli.SurveillanceStop()

    End Sub 'SetupAction

    ''' <summary>
    ''' Surveillance - Temperature - Humidite
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TeardownAction()
        ' Restores Quitter, surveillance and the cursor; reached even when the action failed.
        Quitter.Enabled = True
        Form01_appli.SurveillanceStart()
        Cursor = Cursors.Default
    End Sub 'TeardownAction

    ''' <summary>
    ''' Demarrage deroulement automatique
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_DemarrerAutomatique_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_DemarrerAutomatique.Click
        ' Le temps d'attente des positionnements automatiques doit être supérieur à zéro
        If My.Settings.TPSTimer = 0 Then
            ' An interval of zero is refused before anything moves.
            MsgBox(My.Resources.Messages.Alert_Mercidesaisirunderoulementsuperieurazero)
            Exit Sub
        End If

        ' An automatic run needs at least one checked point.
        If deroulementSeanceService.ListePointATraiter.Count.Equals(0) Then
            MsgBox(My.Resources.Messages.Alert_Vousnavezselectionneaucunpointledeplacementautomatiquenepeutsefaire)
            Exit Sub
        End If

        Try
            SetupAction()
            ' Each run starts with an empty journal and an empty processed-points list.
            DGV_Journal.Rows.Clear()
            log.DebugFormat("Début du positionnement automatique, Intervalle : {0} ", My.Settings.TPSTimer)
            B_Arreter.Enabled = True
            B_Reset.Enabled = False
            deroulementSeanceService.ListePointTraiter.Clear()

            ' The service receives the interval from the settings and this control's display
            ' methods as callbacks.
            deroulementSeanceService.StartPositionAutomatique(My.Settings.TPSTimer, AddressOf AfficheBoutton, AddressOf AfficheTextToJournal, AddressOf RefreshPage, AddressOf ColorTreeNodeForPosition, AddressOf afficheDeplacementObtenu)
            Refresh()

        Catch ex As Exception 'Remontée erreur

            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' B_Arreter stays enabled only until StartPositionAutomatique returns; B_Reset is
            ' given back in every outcome.
            B_Arreter.Enabled = False
            B_Reset.Enabled = True
            TeardownAction()
        End Try

    End Sub

    ''' <summary>
    ''' Demarrage deroulement semi-automatique
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_DemarrerSemiAutomatique_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_DemarrerSemiAutomatique.Click
        ' Requires at least one checked point, like the automatic start.
        If Not deroulementSeanceService.ListePointATraiter.Count.Equals(0) Then
            Try
                log.DebugFormat("Debut du positionnement semi automatique ")
                SetupAction()
                ' Unlike the automatic start, the Finally block here leaves B_Arreter enabled and
                ' B_Reset disabled. The sequence can then be stepped with Suivant and Precedent
                ' and is ended through B_Arreter, which restores B_Reset.
                GB_Automatique.Enabled = False
                B_Precedent.Enabled = False
                B_Arreter.Enabled = True
                B_Reset.Enabled = False
                deroulementSeanceService.ListePointTraiter.Clear()
                deroulementSeanceService.StartPositionSemiAuto(AddressOf AfficheBoutton, AddressOf AfficheTextToJournal, AddressOf RefreshPage, AddressOf AfficherBouttonZoneSemiAutomatique, AddressOf ColorTreeNodeForPosition, "Semi-automatique", AddressOf afficheDeplacementObtenu)
            Catch ex As Exception 'Remontée erreur
                log.Error(ex)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            Finally
                TeardownAction()
            End Try
        Else
            MsgBox(My.Resources.Messages.Alert_Vousnavezselectionneaucunpointledeplacementsemiautomatiquenepeutsefaire)
        End If

    End Sub


    ''' <summary>
    ''' Deplacement vers le point precedent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_Precedent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Precedent.Click
        Try
            log.DebugFormat("Point précédent semi automatique ")
            SetupAction()
            ' Removes the most recent processed point before the service steps back to the
            ' previous one.
            deroulementSeanceService.ListePointTraiter.Remove(deroulementSeanceService.ListePointTraiter.Last)
            deroulementSeanceService.PreviousPositionSemiAutomatique(AddressOf AfficheBoutton, AddressOf AfficheTextToJournal, AddressOf RefreshPage, AddressOf AfficherBouttonZoneSemiAutomatique, AddressOf ColorTreeNodeForPosition, "Semi-automatique", AddressOf afficheDeplacementObtenu)
        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try
    End Sub

    ''' <summary>
    ''' Deplacement vers le point suivant
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_Suivant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Suivant.Click
        Try
            log.DebugFormat("Point suivant semi automatique ")
            SetupAction()
            ' AfficherBouttonZoneSemiAutomatique is passed so the service can update the Next and
            ' Previous buttons as it advances.
            deroulementSeanceService.NextPositionSemiAutomatique(AddressOf AfficheBoutton, AddressOf AfficheTextToJournal, AddressOf RefreshPage, AddressOf AfficherBouttonZoneSemiAutomatique, AddressOf ColorTreeNodeForPosition, "Semi-automatique", AddressOf afficheDeplacementObtenu)
        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try
    End Sub

    ''' <summary>
    ''' Arret Deplacement semi-automatique
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_Arreter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Arreter.Click
        log.DebugFormat("Arrêt positionnement auto ou semi-automatique")
        Try
            ' The same stop call ends both automatic and semi-automatic sequences.
            deroulementSeanceService.StopPositionAutomatique()

            deroulementSeanceService.ListePointTraiter.Clear()

            log.DebugFormat("Arret du positionnement")
            DGV_Journal.Rows.Clear()
            ' Re-enables both mode groups and the tree, and leaves only Start enabled in the
            ' semi-automatic zone.
            AfficheBoutton(True, True, True, True, False, True)
            B_Arreter.Enabled = False
            AfficherBouttonZoneSemiAutomatique(False, False, True)
            B_Reset.Enabled = True
        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' TeardownAction runs here without a matching SetupAction; it only restores Quitter,
            ' surveillance and the cursor.
            TeardownAction()
        End Try
    End Sub

    ''' <summary>
    ''' Quitter - inputFieldAcceptation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Quitter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Quitter.Click
        ' Detaches the session from the service, then starts the movement-history report on
        ' BackgroundWorker1 while this thread moves the axes.
        deroulementSeanceService.SeanceCourante = Nothing
        BackgroundWorker1.RunWorkerAsync()
        Cursor = Cursors.WaitCursor
        Form01_appli.SurveillanceStop()

        Try

            ' Sends the hardware back to the origin (0, 0, 0) before the control closes.
            DeplacementService.Deplacement(New Position(0, 0, 0), Nothing)
        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            AfficheBoutton(True, True, True, True, False, True)
            ' Raised in every outcome, so the host is always told to close this control.
            RaiseCloseUserControl()
            Form01_appli.SurveillanceStart()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Remise a zero
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub B_Reset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Reset.Click
        log.DebugFormat("Remise à Zéro")
        ' Disabled for the duration so a second reset cannot start during the move.
        B_Reset.Enabled = False
        SetupAction()

        Try

            For Each treeNode As TreeNode In ChampsTreeView.Nodes
                For Each childNode As TreeNode In treeNode.Nodes
                    ' Clears every point highlight and the tree selection before the move.
                    childNode.BackColor = Color.Empty
                    ChampsTreeView.SelectedNode = Nothing
                Next
            Next

            ' A reset is a manual move to (0, 0, 0) through the deroulement service.
            deroulementSeanceService.StartPositionManuelle(New Position(0, 0, 0), AddressOf AfficheBoutton, AddressOf AfficheTextToJournal, AddressOf RefreshPage, AddressOf afficheDeplacementObtenu)

        Catch ex As Exception 'Remontée erreur
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            B_Reset.Enabled = True
            TeardownAction()
        End Try
    End Sub

    ''' <summary>
    ''' Enregistrement de la valeur du timer
    ''' </summary>
    ''' <param name="timerValue"></param>
    ''' <remarks></remarks>
    Private Sub getTimerValue(ByVal timerValue As Integer)
        ' Read by the next automatic start and by Load to highlight the matching timer button.
        My.Settings.TPSTimer = timerValue
    End Sub

    ''' <summary>
    ''' Fermeture timer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub closeMe()


    End Sub

    ''' <summary>
    ''' Cochage ou decochage de la totalite des points de la treeView
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub slectAllPoints_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles slectAllPoints.CheckedChanged
        ' Sets every field and point node. Each assignment raises AfterCheck with an Unknown
        ' action, so nothing cascades, but the selection is re-registered after every node.
        For Each treeNode As TreeNode In ChampsTreeView.Nodes
            treeNode.Checked = slectAllPoints.Checked
            For Each childNode As TreeNode In treeNode.Nodes
                childNode.Checked = slectAllPoints.Checked
            Next
        Next
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The worker runs on a pool thread, so its UI culture is switched to the configured one
        ' for the report and restored afterwards, leaving the thread as it was found.
        Dim currentCultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(GlobalConfiguration.Instance.Culture)
            ServiceFactory.Instance.CreateControleQualiteService().GenererRapportHistoriqueDeplacement(HitSystem.Instance)
        Finally
            Thread.CurrentThread.CurrentUICulture = currentCultureInfo
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the service must be created and given the session before Load uses them, and
    ''' nfi already exists here because field initialisers run before the constructor body.
    ''' </summary>
    Public Sub New(ByVal seance As RtPlan)
        Me.seance = seance
        Me.deroulementSeanceService = ServiceFactory.Instance.CreateDeroulementSeanceService
        Me.deroulementSeanceService.SeanceCourante = seance
        ' Removes thousands separators from every number formatted with nfi.
        nfi.NumberGroupSeparator = ""

        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Raised by Quitter_Click; the host handles it to remove this control.
    ''' </summary>
    Public Event CloseUserControl()

    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub

End Class
