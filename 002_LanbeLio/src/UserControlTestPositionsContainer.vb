' Runs a stepped motion test of the laser heads along the axes the user ticks, one setpoint at a
' time, inside a WinForms control. Ticking an axis collects the heads the movement service reports
' for it and lists their names in a text box, and the timer control sets how many seconds each
' step dwells. Start sweeps the setpoint from 0 to +250 mm and then from -10 to -250 mm in 10 mm
' steps, returning to 0 between and after the sweeps. Start, Stop, the dwell loop and the move
' wrapper all share _testStarted, which lets a Stop click handled during a wait end the sweep.
' Main-form surveillance is stopped while a test runs and restarted by TeardownAction.
Imports System.Text
Imports log4net
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.BObjects
Imports WelviMex.Services

Public Class UserControlTestPositionsContainer
    '<Meo label="Avancement">
    Private ReadOnly _log As ILog = LogManager.GetLogger("UserControlTestPositionsContainer")

    'Tete choisie 
    Private _listeTete As List(Of ILaserHead)
    ''' <summary>
    ''' Display names matching _listeTete, one per head per ticked axis; a head on two ticked axes
    ''' appears twice.
    ''' </summary>
    Private _listeNomTete As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Dwell per step in seconds, set through SetTimerValue; a value of 0 makes Start refuse to
    ''' run.
    ''' </summary>
    Private _timerValue As Integer = 5
    ''' <summary>
    ''' One Position object reused for every move; getConsigne overwrites its coordinates in place.
    ''' </summary>
    Private _consigneDeplacement As Position
    ''' <summary>
    ''' True from SetupAction until Stop or TeardownAction; the sweep loops, Attente, Deplacement
    ''' and Quit all read it.
    ''' </summary>
    Private _testStarted As Boolean

    'information relative au deplacement
    Private ReadOnly CONSIGNEMAX As Integer = 250
    ''' <summary>
    ''' With the 10 mm step, the positive sweep visits 26 setpoints (0 to 250) and the negative
    ''' sweep 25 (-10 to -250), all inside the trackbar range.
    ''' </summary>
    Private ReadOnly CONSIGNEMIN As Integer = -250
    Private ReadOnly UNITE As String = " mm"
    Private ReadOnly PAS As Integer = 10
    ''' <summary>
    ''' Mirror the axis checkboxes and choose which coordinates getConsigne drives.
    ''' </summary>
    Private _axeX As Boolean
    Private _axeY As Boolean
    Private _axeZ As Boolean
    ''' <summary>
    ''' Fetched once when the control is built and used for every move and head lookup.
    ''' </summary>
    Private DeplacementService As IDeplacementService = ServiceFactory.Instance.GetDeplacementService
    ' </Meo>

    Public Event CloseUserControl()
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Configure le scaling DPI spécifiquement pour UserControlTestPositionsContainer
    ''' </summary>
    Private Sub ConfigureDpiScaling()
        ' Scales against 96 DPI: at 144 DPI the factor is 1.5, the font becomes min(13.5, 11) = 11
        ' pt, the start and stop buttons 45 px high and the quit button 72 px square; at 96 DPI or
        ' below nothing changes.
        Try
            Using g As Graphics = Me.CreateGraphics()
                Dim dpiX As Single = g.DpiX
                Dim scaleFactor As Single = dpiX / 96.0F

                _log.Info($"UserControlTestPositions DPI: {dpiX}, Scale: {scaleFactor:F2}")

                If scaleFactor > 1.0F Then
                    ' Ajuster les polices
                    Dim fontSize As Single = Math.Min(9.0F * scaleFactor, 11.0F)
                    Dim scaledFont = New Font("Microsoft Sans Serif", fontSize)

                    ' Appliquer la police aux GroupBox et leurs contrôles
                    Me.GB_position.Font = scaledFont
                    Me.Gb_axes.Font = scaledFont
                    Me.Gb_SelectionAxes.Font = scaledFont

                    ' Ajuster les hauteurs des boutons
                    Dim buttonHeight As Integer = CInt(30 * scaleFactor)
                    Me.B_start.Height = buttonHeight
                    Me.B_stop.Height = buttonHeight

                    ' Ajuster la taille du bouton Quitter
                    Dim quitButtonSize As Integer = CInt(48 * scaleFactor)
                    Me.B_Quitter.Size = New Size(quitButtonSize, quitButtonSize)

                    ' Ajuster les trackbars
                    Me.TB_progress.Height = CInt(45 * scaleFactor)

                    ' Ajuster les checkboxs
                    Dim checkHeight As Integer = CInt(20 * scaleFactor)
                    Me.Ck_x.Height = checkHeight
                    Me.Ck_y.Height = checkHeight
                    Me.Ck_z.Height = checkHeight

                    ' Ajuster les labels dans GB_position
                    For Each ctrl As Control In Me.GB_position.Controls
                        If TypeOf ctrl Is Label Then
                            DirectCast(ctrl, Label).Font = scaledFont
                        End If
                    Next

                    ' Ajuster les labels dans Gb_SelectionAxes
                    For Each ctrl As Control In Me.Gb_SelectionAxes.Controls
                        If TypeOf ctrl Is Label Then
                            DirectCast(ctrl, Label).Font = scaledFont
                        End If
                    Next

                    ' Ajuster la TextBox
                    Me.TB_teteactives.Font = scaledFont

                    ' Forcer le redimensionnement
                    Me.PerformLayout()

                    _log.Info("Configuration DPI terminée avec succès")
                End If
            End Using
        Catch ex As Exception
            ' A failure is only logged and the designer layout stays as it is.
            _log.Error("Erreur lors de la configuration DPI", ex)
        End Try
    End Sub

    ' <Meo label="Avancement">
    Private Function getConsigne(consigne As Integer, position As Position) As Position


        ' Each ticked axis takes the setpoint and each unticked axis is forced to 0, so with X and
        ' Z ticked and consigne 30 the result is (30, 0, 30).
        If _axeX Then
            position.XCoordinate = consigne
        Else
            position.XCoordinate = 0
        End If


        If _axeY Then
            position.YCoordinate = consigne
        Else
            position.YCoordinate = 0
        End If

        If _axeZ Then
            position.ZCoordinate = consigne
        Else
            position.ZCoordinate = 0
        End If

        Return position
    End Function

    ''' <summary>
    ''' Surveillance stopped here stays off for the whole test, because Deplacement restarts it only
    ''' when _testStarted is false.
    ''' </summary>
    Public Sub SetupAction()
        B_start.Enabled = False
        B_stop.Enabled = True
        SetIHMState(False)
        _testStarted = True
        Form01_appli.SurveillanceStop()
    End Sub

    ''' <summary>
    ''' Runs from Start's Finally, so the controls and surveillance come back however the sweep
    ''' ended.
    ''' </summary>
    Public Sub TeardownAction()
        SetIHMState(True)
        Form01_appli.SurveillanceStart()
        B_start.Enabled = True
        B_stop.Enabled = False
        _testStarted = False
    End Sub

    ''' <summary>
    ''' Axes with no heads are disabled so they can never be ticked, and the heads are sent to the
    ''' origin before any test.
    ''' </summary>
    Private Sub UserControlTestPositionsContainer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor
        Form01_appli.SurveillanceStop()

        If HitSystem.Instance.TetesX.Count = 0 Then Ck_x.Enabled = False
        If HitSystem.Instance.TetesY.Count = 0 Then Ck_y.Enabled = False
        If HitSystem.Instance.TetesZ.Count = 0 Then Ck_z.Enabled = False


        Try

            L_StatusValue.Text = String.Empty
            _listeTete = New List(Of ILaserHead)
            _consigneDeplacement = New Position(0, 0, 0)
            LB_consigneMax.Text = CONSIGNEMAX.ToString & UNITE
            LB_consigneMin.Text = CONSIGNEMIN.ToString & UNITE

            lb_ref.Text = HitSystem.Instance.CoordinateSystem

            AddHandler UcTimer.SetTimerValue, AddressOf SetTimerValue

            UcTimer.Bt_5.FlatStyle = FlatStyle.Flat

            TB_progress.Maximum = CONSIGNEMAX
            TB_progress.Minimum = CONSIGNEMIN
            TB_progress.Value = 0
            lb_consigne.Text = TB_progress.Value.ToString & UNITE

            ' Sends every head to (0, 0, 0) so the trackbar's 0 matches the real position.
            DeplacementService.Deplacement(_consigneDeplacement, Nothing)
        Catch ex As Exception
            _log.ErrorFormat("UserControlTestPositionsContainer_Load: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' Restarts surveillance even when the initial move fails.
            Form01_appli.SurveillanceStart()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub B_Quitter_Click(sender As Object, e As EventArgs) Handles B_Quitter.Click
        Try
            ' Quitting is ignored while a test runs; otherwise the heads go to calibration and the
            ' host is asked to close the control.
            If Not _testStarted Then
                HitSystem.Instance.GoToCalibration()
                Refresh()
                RaiseEvent CloseUserControl()
            End If
        Catch ex As Exception
            _log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reached through Application.DoEvents inside Start's wait. Clearing _testStarted first makes
    ''' the sweep exit at its next check and lets Deplacement restart surveillance after the return
    ''' to 0.
    ''' </summary>
    Private Sub B_stop_Click(sender As Object, e As EventArgs) Handles B_stop.Click
        Form01_appli.SurveillanceStop()
        Try
            _testStarted = False
            _consigneDeplacement = getConsigne(0, _consigneDeplacement)

            Deplacement(_consigneDeplacement)
            TB_progress.Value = 0
            lb_consigne.Text = TB_progress.Value.ToString & UNITE

        Catch ex As Exception
            _log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            Form01_appli.SurveillanceStart()
        End Try
    End Sub

    Private Sub B_start_Click(sender As Object, e As EventArgs) Handles B_start.Click
        Try
            ' Both checks return before SetupAction, so the controls stay unlocked and
            ' surveillance untouched.
            If _timerValue = 0 Then
                MsgBox(My.Resources.Messages.Alert_SelectTimerValue, MsgBoxStyle.Information)
                Exit Sub
            End If

            If _axeX = False And _axeY = False And _axeZ = False Then
                MsgBox(My.Resources.Messages.Alert_SelectAxes, MsgBoxStyle.Information)
                Exit Sub
            End If

            SetupAction()

            ' POSITION POSITIF
            Try
                Dim i As Integer

                ' Setpoints 0, 10, ..., 250; each step moves, updates the trackbar, beeps, then
                ' waits _timerValue seconds.
                For i = 0 To CONSIGNEMAX Step PAS
                    _consigneDeplacement = getConsigne(i, _consigneDeplacement)
                    Deplacement(_consigneDeplacement)
                    ' A stop clicked during the move has already sent the heads to 0 and shown 0.
                    If Not _testStarted Then Exit Sub
                    TB_progress.Value = i
                    lb_consigne.Text = TB_progress.Value.ToString() & UNITE
                    TB_progress.Refresh()
                    Beep()
                    Attente(_timerValue)
                    If Not _testStarted Then Exit Sub
                Next
            Catch ex As DeplacementException
                ' A movement error ends only the positive sweep; the code still returns to 0 and
                ' runs the negative sweep.
                MsgBox(My.Resources.Messages.Alert_DepartCetteInstallation, MsgBoxStyle.Exclamation)
            End Try

            ' POSITION NULLE
            _consigneDeplacement = getConsigne(0, _consigneDeplacement)
            ' Return to the origin between the two sweeps, with one full dwell there.
            Deplacement(_consigneDeplacement)
            TB_progress.Value = 0
            lb_consigne.Text = TB_progress.Value.ToString() & UNITE
            Attente(_timerValue)
            If Not _testStarted Then Exit Sub

            ' POSITION NEGATIVE
            Try
                Dim i As Integer

                ' Starts at -10 because 0 was already visited between the sweeps; setpoints -10,
                ' -20, ..., -250.
                For i = -PAS To CONSIGNEMIN Step -PAS
                    _consigneDeplacement = getConsigne(i, _consigneDeplacement)
                    Deplacement(_consigneDeplacement)
                    ' A stop clicked during the move has already sent the heads to 0 and shown 0.
                    If Not _testStarted Then Exit Sub
                    TB_progress.Value = i
                    lb_consigne.Text = TB_progress.Value.ToString() & UNITE
                    TB_progress.Refresh()
                    Beep()
                    Attente(_timerValue)
                    If Not _testStarted Then Exit Sub
                Next
            Catch ex As DeplacementException
                MsgBox(My.Resources.Messages.Alert_DepartCetteInstallation, MsgBoxStyle.Exclamation)
            End Try

            'POSITION NULLE
            _consigneDeplacement = getConsigne(0, _consigneDeplacement)
            ' Final return to the origin. Every Exit Sub above skips it, since Stop has already
            ' sent the heads to 0.
            Deplacement(_consigneDeplacement)
            TB_progress.Value = 0
            lb_consigne.Text = TB_progress.Value.ToString() & UNITE

        Catch ex As Exception
            _log.ErrorFormat("B_start_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' The Finally also runs on the Exit Sub paths, so the controls are always unlocked and
            ' _testStarted cleared.
            TeardownAction()
        End Try
    End Sub

    ''' <summary>
    ''' Ticking adds the axis heads and their names, unticking removes them, and the text box is
    ''' rebuilt either way.
    ''' </summary>
    Private Sub Ck_x_CheckedChanged(sender As Object, e As EventArgs) Handles Ck_x.CheckedChanged

        Dim TeteIncluded As New List(Of ILaserHead)
        _axeX = Ck_x.Checked

        If _axeX Then
            TeteIncluded.AddRange(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.X))
            AddtoList(TeteIncluded, AxeEnum.X)
        Else
            ' List.Remove matches by Equals, so the heads returned here must equal the ones added
            ' when the box was ticked.
            DeleteTeteFromList(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.X).ToList, AxeEnum.X)
        End If
        FillHeadList()
    End Sub

    Private Sub Ck_y_CheckedChanged(sender As Object, e As EventArgs) Handles Ck_y.CheckedChanged

        Dim TeteIncluded As New List(Of ILaserHead)
        _axeY = Ck_y.Checked

        If _axeY Then
            TeteIncluded.AddRange(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Y))
            AddtoList(TeteIncluded, AxeEnum.Y)
        Else
            DeleteTeteFromList(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Y).ToList, AxeEnum.Y)
        End If
        FillHeadList()
    End Sub

    Private Sub Ck_z_CheckedChanged(sender As Object, e As EventArgs) Handles Ck_z.CheckedChanged

        Dim TeteIncluded As New List(Of ILaserHead)
        _axeZ = Ck_z.Checked

        If _axeZ Then
            TeteIncluded.AddRange(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Z))
            AddtoList(TeteIncluded, AxeEnum.Z)
        Else
            DeleteTeteFromList(DeplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Z).ToList, AxeEnum.Z)
        End If
        FillHeadList()
    End Sub

    ''' <summary>
    ''' _listeTete.Remove drops only the first matching entry, so a head added for two axes keeps
    ''' one entry when one axis is unticked.
    ''' </summary>
    Private Sub DeleteTeteFromList(toDelete As List(Of WelviMex.Hardware.ILaserHead), axes As AxeEnum)
        For Each tete As ILaserHead In toDelete
            _listeTete.Remove(tete)
            ' Exit For is required: removing from _listeNomTete while enumerating it would throw
            ' on the next step. Only the first name built by AddtoList for this head and axis is
            ' removed.
            For Each nom As String In _listeNomTete
                If nom = tete.TypeTete & " (" & axes.ToString & ") " Then
                    _listeNomTete.Remove(nom)
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Heads and names are appended in the same order, so the text box lists them in the order the
    ''' axes were ticked.
    ''' </summary>
    Private Sub AddtoList(tetes As List(Of WelviMex.Hardware.ILaserHead), axes As AxeEnum)
        _listeTete.AddRange(tetes)
        For Each tete As ILaserHead In tetes
            ' A head of type T on axis Y is listed as "T (Y) ". DeleteTeteFromList looks for this
            ' exact text.
            _listeNomTete.Add(tete.TypeTete & " (" & axes.ToString & ") ")
        Next
    End Sub

    ''' <summary>
    ''' One name per line, rebuilt from scratch each time so it always matches _listeNomTete.
    ''' </summary>
    Private Sub FillHeadList()
        Dim sb As New StringBuilder
        For Each nom As String In _listeNomTete
            sb.AppendLine(nom)
        Next
        TB_teteactives.Text = sb.ToString()
    End Sub

    ''' <summary>
    ''' Attend pendant une durée (en sec) par tranches de 100 ms
    ''' L'attente peut être arrétée avec stop (_testStarted=False)
    ''' </summary>
    ''' <param name="attente">Durée d'attente en secondes</param>
    ''' <remarks></remarks>
    Private Sub Attente(ByVal attente As Integer)

        ' Polls every 100 ms, and the inclusive bound adds one pass: 5 s gives 0 to 5000 step 100,
        ' 51 passes of about 100 ms. DoEvents lets a Stop click run here, and the loop then
        ' returns early.
        Try
            L_StatusValue.Text = My.Resources.Messages.Info_Waiting
            L_StatusValue.BackColor = Color.LightGreen
            L_StatusValue.Refresh()
            Dim totalAttente As Integer = attente * 1000
            Dim i As Integer

            For i = 0 To totalAttente Step 100
                Application.DoEvents()
                If Not _testStarted Then
                    Exit Sub
                End If
                Threading.Thread.Sleep(100)
            Next
        Finally
            ' The Finally clears the status whether the wait ran out or was stopped.
            L_StatusValue.Text = String.Empty
            L_StatusValue.BackColor = Control.DefaultBackColor
            L_StatusValue.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Déplacement vers la postion donnée en entrée
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Deplacement(ByVal point As Position)

        ' The wait cursor and status stay until DeplacementService.Deplacement returns. The
        ' Finally restores them even when the move throws; surveillance stays stopped while a
        ' test runs, as SetupAction left it.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Form01_appli.SurveillanceStop()
        Try
            ' The label is refreshed at once because the UI thread is blocked during the move and
            ' would not repaint it otherwise.
            L_StatusValue.Text = My.Resources.Messages.Info_Moving
            L_StatusValue.BackColor = Color.LightCoral
            L_StatusValue.Refresh()
            DeplacementService.Deplacement(point, Nothing)
        Finally
            L_StatusValue.Text = String.Empty
            L_StatusValue.BackColor = Control.DefaultBackColor
            L_StatusValue.Refresh()
            If Not _testStarted Then Form01_appli.SurveillanceStart()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Handler for UcTimer.SetTimerValue, attached in Load.
    ''' </summary>
    Private Sub SetTimerValue(timerValue As Integer)
        _timerValue = timerValue
    End Sub

    ''' <summary>
    ''' Locks axis selection and the timer during a test, so the axis flags and _timerValue cannot
    ''' change mid-sweep.
    ''' </summary>
    Private Sub SetIHMState(state As Boolean)
        Gb_SelectionAxes.Enabled = state
        UcTimer.Enabled = state
    End Sub

End Class
