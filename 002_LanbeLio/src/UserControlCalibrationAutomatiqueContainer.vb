' Runs automatic calibration of laser heads against a phantom and lets the user review, save or
' discard the results. On load, one child calibration control is stacked per online
' auto-calibrable head, followed by the start/stop buttons and a scrolling graph. Starting a run
' aligns each checked head for each checked colour. Results go into the red and green per-head
' dictionaries, and live progress is fed back through ScanProgress to the graph and log box.
' Saving copies those dictionaries onto the heads and persists every head. Check_Modifications
' compares the dictionaries with the heads' current calibrations to decide whether to warn before
' a new run or before leaving.
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services
Imports log4net
Imports MidaTra.Exceptions
Imports ZedGraph

Public Class UserControlCalibrationAutomatiqueContainer
    Private ReadOnly log As ILog = LogManager.GetLogger("UserControlCalibrationAutomatiqueContainer")
    ''' <summary>
    ''' Snapshot of the current calibrations taken at load and after each save; it is handed to the
    ''' calibration report, so the report receives the map from before the save it documents.
    ''' </summary>
    Private listCurrentCalib As IDictionary(Of ILaserHead, IList(Of Calibration))
    Private controleQualite As IControleQualiteService = ServiceFactory.Instance.CreateControleQualiteService()
    Public Event CloseUserControl()
    Private CalibrationService As ICalibrationService = ServiceFactory.Instance.GetCalibrationService()
    Private Configuration As IConfigurationService = ServiceFactory.Instance.GetConfigurationService()
    Private Const GRAPH_SIZE As Integer = 200
    Private Const GRAPH_MAXY As Integer = 1100
    Private _calibrationAutomatiques As New List(Of UserControlCalibrationAutomatique)
    Private _objectTete As IList(Of ILaserHead)
    Private _buttons As UserControlCalibrationAutomatiqueButtons
    ''' <summary>
    ''' Set by the stop button and read-and-reset by ScanProgress, so a single click is reported to
    ''' the running alignment only once.
    ''' </summary>
    Private _stopping As Boolean


    ''' <summary>
    ''' Three fixed-size sample buffers (blue, red, lime curves). GraphInit binds these exact
    ''' objects to the graph, so they are only mutated in place, never replaced.
    ''' </summary>
    Private _dsen As PointPairList
    Private _dsenR As PointPairList
    Private _esen As PointPairList

    ''' <summary>
    ''' Per-head results of the latest run, one dictionary per colour. Before aligning, an entry is
    ''' seeded with the head's current calibration, so a colour that is skipped or fails keeps its
    ''' existing value when saved.
    ''' </summary>
    Private _calibrationRouges As IDictionary(Of ILaserHead, Calibration) = New Dictionary(Of ILaserHead, Calibration)
    Private _calibrationVertes As IDictionary(Of ILaserHead, Calibration) = New Dictionary(Of ILaserHead, Calibration)

    Private _adrMoteur1 As Integer
    Private _adrMoteur2 As Integer


    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="objectTete">les têtes à traiter</param>
    Public Sub New(ByVal objectTete As IList(Of ILaserHead))
        ' L'appel est requis par le concepteur.
        InitializeComponent()

        _objectTete = objectTete
        ' Every head that reports it is not auto-calibrable is taken out here. The list is the
        ' caller's own object, so the caller sees the removal too.
        Dim tetesNonCalibrablesAuto As IEnumerable(Of ILaserHead) = _objectTete.Where(Function(o) Not o.IsCalibrableAuto())
        For Each tete As ILaserHead In tetesNonCalibrablesAuto.ToList()
            _objectTete.Remove(tete)
        Next

        ' Created once here so the curves added in GraphInit keep pointing at the same lists for
        ' the control's lifetime.
        _dsen = New PointPairList
        _dsenR = New PointPairList
        _esen = New PointPairList
        _adrMoteur1 = 0
        _adrMoteur2 = 0
    End Sub

    Private Sub UserControlCalibrationAutomatiqueContainer_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim location As Point

        Try
            ' Child controls are stacked vertically starting 3 pixels below Lbl_Translation; each
            ' InitControl call returns the point just under the control it placed.
            location = New Point(10, Lbl_Translation.Location.Y + Lbl_Translation.Height + 3)

            ' The current user is attached to the quality-control service before any report can be
            ' generated by SaveCalibration.
            controleQualite.SystemUserCourant = ServiceFactory.Instance.CreateUtilisateurService().CurrentUser
            listCurrentCalib = CalibrationService.GetCurrentCalibrationsMap()

            If (_objectTete IsNot Nothing) Then
                For Each tete As ILaserHead In _objectTete
                    ' Only online heads get a control, so offline heads can never be selected,
                    ' aligned or saved from this screen.
                    If (tete.StatutTete = StatutTeteEnum.Online) Then
                        location = InitControl(tete, location, False)
                    End If
                Next
            End If
            InitControlButtons(location)

            GraphInit()
        Catch ex As Exception
            log.ErrorFormat("UserControlCalibrationAutomatiqueContainer_Load: {0}", ex.Message)
            MsgBox(My.Resources.Messages.Alert_Operationinterrompue, vbCritical, My.Resources.Messages.Alert_Error)
        End Try

        ' Assigning Checked raises the CheckedChanged handlers when the value changes, which
        ' applies the exclusion to every child control already created above.
        CB_DisableRED.Checked = My.Settings.CalibautoRedExclude
        CB_DisableGREEN.Checked = My.Settings.CalibautoGreenExclude
    End Sub

    ''' <summary>
    ''' Runs one full calibration pass. Unsaved results are handled first because the run overwrites
    ''' the red/green dictionaries. The system is then prepared, the phantom is pinged, and each
    ''' selected head/colour pair is aligned in turn with a progress step per pair. The Finally
    ''' block always re-enables the screen, including after the early Exit Sub when the phantom does
    ''' not answer.
    ''' </summary>
    Private Sub OnDemarrerClicked(sender As Object, e As EventArgs)
        '#Region "OnDemarrerClicked"
        Dim scanProgressDelegate As CalibrationProgressDelegate = AddressOf ScanProgress

        Try
            'Gestion de sauvegarde
            If Check_Modifications() Then
                Dim message As String = My.Resources.Messages.Alert_thereisunsaveddata
                Dim reponse As MsgBoxResult = MsgBox(message, vbQuestion + vbYesNo, "Confirmation")
                If reponse = MsgBoxResult.Yes Then
                    'Lancer la sauvegarde
                    Call SaveCalibration()
                Else
                    'Clear les calibrations en cours.
                    For Each uclc As UserControlCalibrationAutomatique In _calibrationAutomatiques
                        ' Discarding only clears the children's display; the dictionaries are
                        ' reseeded for each selected head further down.
                        uclc.ClearNouvelleCalibration()
                    Next
                End If
            End If

            log.Info("Starting Smart Calibration")
            SetupAction()
            _buttons.SetupDemarrer()

            ' Reset at the start so a stop clicked while idle does not abort the new run
            ' immediately.
            _stopping = False
            GraphClear()
            RTB_fildeleau.Clear()

            If (Not CalibrationService.PingFantome()) Then
                MsgBox(My.Resources.Messages.Alert_ImpossibledecommuniqueraveclefantomeAssurezvousquilestcorrectementalimente)
                Exit Sub
            End If

            ' Total steps = sum of checked colours over checked heads; e.g. head A red+green and
            ' head B red only gives 3, and the bar advances 0→1→2→3.
            Dim stepCount As Integer = GetStepCount()
            Dim stepCurrent As Integer = 0
            _buttons.CalibrationProgress(0, stepCount, stepCurrent)

            Dim userControlCalibrationAutomatiques As IList(Of UserControlCalibrationAutomatique) = GetSelectedUserControls()
            For Each uclc As UserControlCalibrationAutomatique In userControlCalibrationAutomatiques
                Dim head As ILaserHead = uclc.LaserHead
                'Récupération de la calibration courante
                _calibrationRouges(head) = head.GetCalibration(CouleurLaser.ROUGE)
                _calibrationVertes(head) = head.GetCalibration(CouleurLaser.VERT)

                'on récupère la couleur a traiter 
                Dim couleurs As IList(Of Byte) = GetSelectedColors(uclc)
                For Each couleur As Byte In couleurs
                    'on demande au service de calibration de trouvé le point "zero" (en fonction de la couleur du SMA en entrée)
                    Try
                        GB_Tete.Text = String.Format("{0} - {1}", uclc.LaserHead().TypeTete(), IIf(couleur = CouleurLaser.ROUGE, My.Resources.Messages.CouleurRouge, My.Resources.Messages.CouleurVert))
                        Dim config As IList(Of PhantomConfig) = Configuration.PhantomCommonConfig.GetHeadConfiguration(uclc.LaserHead().RailAdr)
                        ' Blocks while aligning and calls ScanProgress repeatedly to report text,
                        ' samples and motor positions and to ask whether to stop.
                        Dim calibration As Calibration = CalibrationService.AlignCellulesFantome(head, config, couleur, scanProgressDelegate, False)
                        If (couleur = CouleurLaser.ROUGE) Then
                            _calibrationRouges(head) = calibration
                        Else
                            _calibrationVertes(head) = calibration
                        End If
                        'on envoie le zéro au GUI
                        uclc.FillNouvelleCalibration(head, calibration, couleur)
                    Catch ex As DeviceException
                        log.ErrorFormat("OnDemarrerClicked: device:{0}, {1}", ex.Device.Address(), ex.Message)
                        MsgBox(String.Format(My.Resources.Messages.Alert_Impdedalignerlatete0aveclelaser12, uclc.LaserHead().TypeTete(), CouleurLaser.ColorNames(couleur), ex.Message), MsgBoxStyle.ApplicationModal)
                    Catch ex As HardwareException
                        log.ErrorFormat("OnDemarrerClicked: {0}", ex.Message)
                        MsgBox(String.Format(My.Resources.Messages.Alert_Impdedalignerlatete0aveclelaser12, uclc.LaserHead().TypeTete(), CouleurLaser.ColorNames(couleur), ex.Message), MsgBoxStyle.ApplicationModal)
                    End Try
                    ' Incremented even after a failure so the progress bar still reaches
                    ' stepCount.
                    stepCurrent += 1
                    _buttons.CalibrationProgress(0, stepCount, stepCurrent)
                Next
            Next

            log.Info("Smart calibration finished. Here is the log" & RTB_fildeleau.Text.Replace(vbLf, vbCrLf & vbTab))
            MsgBox(My.Resources.Messages.Alert_Calibrationautomatiqueterminee, MsgBoxStyle.ApplicationModal)
        Catch ex As InterruptedException
            log.ErrorFormat("OnDemarrerClicked: {0}", ex.Message)
            MsgBox(My.Resources.Messages.Alert_Operationinterrompue, vbExclamation)
        Finally
            _buttons.TeardownDemarrer()
            TeardownAction()
        End Try
        '#End Region
    End Sub

    Private Sub OnStopDemarrerClicked(sender As Object, e As EventArgs)
        _stopping = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when Check_Modifications finds unsaved results; with none, it
    ''' leaves directly, switching the system back to calibration mode and raising CloseUserControl.
    ''' </summary>
    Private Sub Quitter_Click(sender As Object, e As EventArgs) Handles B_Quitter.Click
        '#Region "Quitter_Click"
        Try
            Dim modifications As Boolean = Check_Modifications()
            Dim isOkToLeave As Boolean = Not modifications
            If modifications Then
                'il peut y avoir des modifications a sauvegardées
                Dim msg As String = My.Resources.Messages.Alert_Attentionvousnavezpassauvegardelacalibrationquitter
                Dim reponse As MsgBoxResult = MsgBox(msg, vbQuestion + vbYesNo, "Confirmation")
                isOkToLeave = MsgBoxResult.Yes.Equals(reponse)
            End If

            If isOkToLeave Then
                HitSystem.Instance.GoToCalibration()
                Me.Refresh()
                RaiseCloseUserControl()
            End If
        Catch ex As Exception
            log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        End Try
        '#End Region
    End Sub

    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub

    ''' <summary>
    ''' Copies each child's head results from the dictionaries onto the head, then persists all
    ''' heads in HitSystem's map, not only those shown here. On success it prints the report using
    ''' the previous snapshot, resets every child's old/new display, and retakes the snapshot. A
    ''' failed save is reported, but the children are still reset and the snapshot is refreshed.
    ''' </summary>
    Private Sub SaveCalibration()
        '#Region "SaveCalibration"
        Try
            'faire la copy des calibs resultante de la calib automatique vers les calibs courantes
            For Each uclCalibrationAuto As UserControlCalibrationAutomatique In _calibrationAutomatiques
                Dim head As ILaserHead = uclCalibrationAuto.LaserHead()
                ' ContainsKey guards heads that have never been part of a run since the control
                ' loaded.
                If (_calibrationRouges.ContainsKey(head)) Then
                    head.SetCalibration(CouleurLaser.ROUGE, _calibrationRouges(head))
                End If
                If (_calibrationVertes.ContainsKey(head)) Then
                    head.SetCalibration(CouleurLaser.VERT, _calibrationVertes(head))
                End If
            Next

            'sauvegarde de la calibration
            Dim calibrationEnregistree As Boolean = CalibrationService.EnregistreCalibration(HitSystem.Instance.TetesMap().Values)
            If (Not calibrationEnregistree) Then
                MsgBox(My.Resources.Messages.Alert_Problèmelorsdelenregistrementdelacalibration, vbCritical, My.Resources.Messages.Alert_Error)
            Else
                MsgBox(My.Resources.Messages.Alert_Calibrationcorrectementenregistree, vbInformation)

                'Imprimer document de sauvegarde de la calibration
                controleQualite.GenererRapportCalibration(HitSystem.Instance, listCurrentCalib, True)
            End If

            For Each uclc As UserControlCalibrationAutomatique In _calibrationAutomatiques
                uclc.InitAncienneCalibration()
                uclc.ClearNouvelleCalibration()
            Next

            listCurrentCalib = CalibrationService.GetCurrentCalibrationsMap()
            Me.Refresh()
        Catch ex As Exception
            log.Error(ex)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        End Try
        '#End Region
    End Sub

    Private Sub SaveCalibration_Click(sender As Object, e As EventArgs) Handles B_SaveCalibration.Click
        '#Region "SaveCalibration_Click"
        SaveCalibration()
        '#End Region
    End Sub

    Private Sub GraphInit()
        '#Region "GraphInit"
        Dim graphPane As GraphPane = graph.GraphPane
        ' ZedGraph would otherwise scale fonts with the control size.
        graphPane.IsFontsScaled = False ' setting false, otherwise labels and tics not same size relative to other graphs as it scales proportionate to the control size.
        graphPane.Title.IsVisible = False
        graphPane.Border.IsVisible = False
        graphPane.Legend.IsVisible = False

        ' The X axis is hidden and spans the 200 sample slots; the Y axis is fixed at -3..3 with a
        ' grid every 1 and minor ticks every 0.25.
        graphPane.XAxis.IsVisible = False
        graphPane.XAxis.Scale.Min = 0
        graphPane.XAxis.Scale.Max = GRAPH_SIZE

        graphPane.YAxis.Scale.Min = -3
        graphPane.YAxis.Scale.Max = 3
        graphPane.YAxis.Scale.MajorStep = 1
        graphPane.YAxis.Scale.MinorStep = 0.25
        graphPane.YAxis.MinorGrid.IsVisible = True
        graphPane.YAxis.Scale.FontSpec.Size = 10
        graphPane.YAxis.MajorTic.IsOpposite = False
        graphPane.YAxis.MinorTic.IsOpposite = False
        graphPane.YAxis.MinorTic.IsInside = False
        graphPane.YAxis.MinorTic.IsOutside = False
        graphPane.YAxis.MajorTic.IsInside = True
        graphPane.YAxis.MajorTic.IsOutside = False
        graphPane.YAxis.MajorGrid.IsVisible = True
        graphPane.YAxis.Title.IsVisible = False
        graphPane.YAxis.IsVisible = True

        graphPane.CurveList.Clear()

        ' Curves hold references to the buffers, so GraphClear and GraphAdd only need AxisChange
        ' and Refresh to redraw.
        Dim scurve1 As LineItem = graphPane.AddCurve("CellBlue", _dsen, Color.Blue, SymbolType.Circle)
        scurve1.Line.Width = 2
        scurve1.Symbol.Size = 3
        scurve1.Symbol.Fill = New Fill(scurve1.Color)

        Dim scurveR As LineItem = graphPane.AddCurve("CellRed", _dsenR, Color.Red, SymbolType.Circle)
        scurveR.Line.Width = 2
        scurveR.Symbol.Size = 3
        scurveR.Symbol.Fill = New Fill(scurveR.Color)

        Dim ecurve As LineItem = graphPane.AddCurve("CellGreen", _esen, Color.Lime, SymbolType.Circle)
        ecurve.Line.Width = 2
        ecurve.Symbol.Size = 3
        ecurve.Symbol.Fill = New Fill(ecurve.Color)
        '#End Region
    End Sub

    ''' <summary>
    ''' Refills each buffer with 200 points at X = 0..199 whose Y is Double.MaxValue, ZedGraph's
    ''' missing-value marker, so an empty graph draws nothing. The X scale then becomes 0 to 199.
    ''' </summary>
    Private Sub GraphClear()
        '#Region "GraphClear"
        _dsen.Clear()
        _dsenR.Clear()
        _esen.Clear()
        For i As Integer = 0 To GRAPH_SIZE - 1
            _dsen.Add(i, Double.MaxValue)
            _dsenR.Add(i, Double.MaxValue)
            _esen.Add(i, Double.MaxValue)
        Next
        graph.GraphPane.XAxis.Scale.Min = Math.Min(_dsen(0).X, _dsenR(0).X)
        graph.GraphPane.XAxis.Scale.Max = Math.Max(_dsen(_dsen.Count - 1).X, _dsenR(_dsenR.Count - 1).X)
        graph.AxisChange()
        graph.Refresh()
        '#End Region
    End Sub

    ''' <summary>
    ''' Scrolls the graph one slot left and writes the new sample into the last slot (X = 199);
    ''' after 200 calls the oldest sample has been pushed out. Index 0 feeds the blue curve, 1 the
    ''' red and 2 the lime; an invalid reading becomes Double.MaxValue, leaving a gap instead of a
    ''' point.
    ''' </summary>
    Private Sub GraphAdd(ByRef alignStatus As CellValues)
        '#Region "GraphAdd"
        Dim lastIndex As Integer = _dsen.Count - 1
        For i As Integer = 1 To lastIndex
            'Décale tout vers la gauche
            _dsen(i - 1).Y = _dsen(i).Y
            _dsenR(i - 1).Y = _dsenR(i).Y
            _esen(i - 1).Y = _esen(i).Y
            ' Only the lime buffer also carries Z along with the shift.
            _esen(i - 1).Z = _esen(i).Z
        Next
        'Ajoute les valeurs de droite
        _dsen(lastIndex).Y = If(alignStatus.Get(0).Valid, alignStatus.Get(0).Value, Double.MaxValue)
        _dsenR(lastIndex).Y = If(alignStatus.Get(1).Valid, alignStatus.Get(1).Value, Double.MaxValue)
        _esen(lastIndex).Y = If(alignStatus.Get(2).Valid, alignStatus.Get(2).Value, Double.MaxValue)

        graph.AxisChange()
        graph.Refresh()
        '#End Region
    End Sub

    ''' <summary>
    ''' Creates and registers one child calibration control at the given position and returns the
    ''' point directly below it, so successive calls stack controls top to bottom.
    ''' </summary>
    Public Function InitControl(ByVal laserHead As ILaserHead, ByVal position As Point, ByVal verrouille As Boolean) As Point
        '#Region "InitControl"
        Dim control As New UserControlCalibrationAutomatique(laserHead)
        control.Location = position

        control.CheckBoxVerrouille = verrouille
        GB_Calibration.Controls.Add(control)
        _calibrationAutomatiques.Add(control)

        Return New Point(control.Location().X, control.Location().Y + control.Height())
        '#End Region
    End Function
    Public Sub InitControlButtons(ByVal position As Point)
        '#Region "InitControlButtons"
        _buttons = New UserControlCalibrationAutomatiqueButtons
        ' The buttons are placed just below GB_Tete, and their start/stop events drive
        ' OnDemarrerClicked and OnStopDemarrerClicked.
        _buttons.Location = New Point(GB_Tete.Location().X, GB_Tete.Location().Y + GB_Tete.Size().Height)

        AddHandler _buttons.DemarrerClicked, AddressOf OnDemarrerClicked
        AddHandler _buttons.StopDemarrerClicked, AddressOf OnStopDemarrerClicked

        Me.Controls.Add(_buttons)
        '#End Region
    End Sub
    ''' <summary>
    ''' Returns the children whose head is checked, in creation order; both GetStepCount and the run
    ''' loop use it, so the step count matches the loop as long as nothing changes in between.
    ''' </summary>
    Private Function GetSelectedUserControls() As IList(Of UserControlCalibrationAutomatique)
        '#Region "GetSelectedUserControls"
        Dim res As IList(Of UserControlCalibrationAutomatique) = New List(Of UserControlCalibrationAutomatique)

        For Each uclc As UserControlCalibrationAutomatique In _calibrationAutomatiques
            If (uclc.IsChecked()) Then
                res.Add(uclc)
            End If
        Next
        Return res
        '#End Region
    End Function
    ''' <summary>
    ''' Progress callback for the alignment service. Each call either appends pending log text,
    ''' which is then cleared on the context, or plots a sample and shows the three motor positions.
    ''' DoEvents lets pending UI events, including a stop click, be processed during the blocking
    ''' run. The return value is the stop request, handed back once and then reset.
    ''' </summary>
    Private Function ScanProgress(ByRef cpContext As CalibrationProgressContext) As Boolean
        '#Region "ScanProgress"
        If Not cpContext.Fil.Length = 0 Then
            RTB_fildeleau.AppendText(cpContext.Fil)
            RTB_fildeleau.SelectionStart = RTB_fildeleau.Text.Length
            RTB_fildeleau.ScrollToCaret()
            cpContext.Fil = ""
        Else
            GraphAdd(cpContext.CyAlignStatus)
            TB_PosMoteur1.Text = cpContext.PosMoteur1.ToString()
            TB_PosMoteur2.Text = cpContext.PosMoteur2.ToString()
            TB_PosMoteur3.Text = cpContext.PosMoteur3.ToString()
        End If
        Application.DoEvents()
        Dim stopBackup As Boolean = _stopping
        If (_stopping) Then
            _stopping = False
        End If
        Return stopBackup
        '#End Region
    End Function

    ''' <summary>
    ''' Returns True at the first present head whose stored red or green result differs, by Equals,
    ''' from the head's current calibration. Heads without a dictionary entry count as unmodified,
    ''' so before any run this is always False.
    ''' </summary>
    Public Function Check_Modifications() As Boolean
        '#Region "Check_Modifications"
        Check_Modifications = False

        For Each tete As ILaserHead In HitSystem.Instance.TetesMap.Values
            If tete.PresenceTete Then
                If _calibrationRouges.ContainsKey(tete) Then
                    Dim calibRouge = tete.GetCalibration(CouleurLaser.ROUGE)
                    Dim calibNouvelleRouge = _calibrationRouges(tete)
                    Check_Modifications = Not calibRouge.Equals(calibNouvelleRouge)
                    If Check_Modifications Then Exit For
                End If
                If _calibrationVertes.ContainsKey(tete) Then
                    Dim calibVert = tete.GetCalibration(CouleurLaser.VERT)
                    Dim calibNouvelleVerte = _calibrationVertes(tete)
                    Check_Modifications = Not calibVert.Equals(calibNouvelleVerte)
                    If Check_Modifications Then Exit For
                End If
            End If
        Next
        '#End Region
    End Function
    ''' <summary>
    ''' Paired with TeardownAction, which OnDemarrerClicked calls in its Finally block. This pair
    ''' stops surveillance and disables quitting and saving while a run is active, then restores
    ''' them.
    ''' </summary>
    Public Sub SetupAction()
        '#Region "SetupAction"
        Me.Cursor = Cursors.WaitCursor
        Form01_appli.SurveillanceStop()
        Me.B_Quitter.Enabled = False
        Me.B_SaveCalibration.Enabled = False

        CalibrationService.SetupSysteme()
        '#End Region
    End Sub
    Public Sub TeardownAction()
        '#Region "TeardownAction"
        Me.B_Quitter.Enabled = True
        Me.B_SaveCalibration.Enabled = True
        ' Hands both result dictionaries, including the seeded unchanged entries, to HitSystem
        ' when the run ends, whether it succeeded or not.
        HitSystem.Instance.GotoNewCalibration(_calibrationRouges, _calibrationVertes)
        Form01_appli.SurveillanceStart()
        Me.Cursor = Cursors.Default
        '#End Region
    End Sub
    ''' <summary>
    ''' Red is listed before green, so red is always aligned first for a head; a head with neither
    ''' checked contributes no steps.
    ''' </summary>
    Private Function GetSelectedColors(ByVal calibrationAutomatique As UserControlCalibrationAutomatique) As IList(Of Byte)
        '#Region "GetSelectedColors"
        Dim couleurs As IList(Of Byte) = New List(Of Byte)

        If (calibrationAutomatique.IsRedChecked()) Then
            couleurs.Add(CouleurLaser.ROUGE)
        End If
        If (calibrationAutomatique.IsGreenChecked()) Then
            couleurs.Add(CouleurLaser.VERT)
        End If
        Return couleurs
        '#End Region
    End Function
    Private Function GetStepCount() As Integer
        '#Region "GetStepCount"
        Dim res As Integer = 0
        Dim userControlCalibrationAutomatiques As IList(Of UserControlCalibrationAutomatique) = GetSelectedUserControls()
        For Each uclc As UserControlCalibrationAutomatique In userControlCalibrationAutomatiques
            res += GetSelectedColors(uclc).Count
        Next

        Return res
        '#End Region
    End Function

    ''' <summary>
    ''' Stores the exclusion in user settings so it is restored on the next load, and forwards it to
    ''' every child control.
    ''' </summary>
    Private Sub CB_DisableRED_CheckedChanged(sender As Object, e As EventArgs) Handles CB_DisableRED.CheckedChanged
        My.Settings.CalibautoRedExclude = CB_DisableRED.Checked
        For Each uclc As UserControlCalibrationAutomatique In _calibrationAutomatiques
            uclc.DisableRed(CB_DisableRED.Checked)
        Next
    End Sub

    Private Sub CB_DisableGREEN_CheckedChanged(sender As Object, e As EventArgs) Handles CB_DisableGREEN.CheckedChanged
        My.Settings.CalibautoGreenExclude = CB_DisableGREEN.Checked
        For Each uclc As UserControlCalibrationAutomatique In _calibrationAutomatiques
            uclc.DisableGreen(CB_DisableGREEN.Checked)
        Next
    End Sub

End Class
