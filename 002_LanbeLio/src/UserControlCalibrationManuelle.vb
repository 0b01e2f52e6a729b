' Provides a panel for manually calibrating one laser head: the operator sets a signed step offset
' (Deplacement) and clicks a position label to move the translation, tilt or rotation axis by that
' offset. The panel can also reload the head's current calibration, its other-colour calibration
' or a default-constructed one. Every hardware action follows the same bracket: stop Form01_appli
' monitoring, disable the child controls, act, then in Finally refresh the position labels,
' re-enable the controls and restart monitoring. The selected head and the offset are the state
' all handlers share. InitTrackBars is not called from the constructor, so limits and positions
' stay empty until it runs.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Services
Imports log4net
Imports MidaTra.Exceptions

Public Class UserControlCalibrationManuelle

    ' This class manages the manual calibration of a laser head.

    Private Shared log As ILog = log4net.LogManager.GetLogger(GetType(UserControlCalibrationManuelle)) ' Logger

    ''' <summary>
    ''' Head that every move, reload and position read targets; it is assigned only in the
    ''' constructor.
    ''' </summary>
    Dim _laserHeadSelected As ILaserHead
    ''' <summary>
    ''' Signed offset in steps, added to the axis's current position by each click handler; with
    ''' zero, tilt and rotation clicks do nothing.
    ''' </summary>
    Dim consigne As Integer                                     ' Deplacement choisi par l'opérateur
    Public laserActif As Byte
    ''' <summary>
    ''' All heads; the manual-adjust button walks it so that modulation stays on for the selected
    ''' head only.
    ''' </summary>
    Dim objectTete As IList(Of ILaserHead)


    ''' <summary>
    ''' Change the limits text color to black
    ''' </summary>
    Private Sub LimitsInBlack()
        ' Clears the red limit warnings that the click handlers set, because after a calibration
        ' reload they no longer apply.
        minTranslation.ForeColor = Color.Black
        maxTranslation.ForeColor = Color.Black
        minRotation.ForeColor = Color.Black
        maxRotation.ForeColor = Color.Black
        minTilt.ForeColor = Color.Black
        maxTilt.ForeColor = Color.Black
    End Sub


    ''' <summary>
    ''' Re-init and Load a calibration in sensor 
    ''' </summary>
    ''' <param name="calibration">calibration loaded</param>
    Public Sub ReinitCalibration(calibration As Calibration)

        Try
            ' An offline head is left untouched, with no message to the operator.
            If _laserHeadSelected.StatutTete = StatutTeteEnum.Online Then
                InitialisationCalibration(calibration)
                LimitsInBlack()
                Me.Refresh()
            End If
        Catch ex As Exception
            log.ErrorFormat("ReinitCalibration: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub


    Public Sub CalibrationAutreCouleur()

        Try
            ' The other-colour calibration is applied through the same online check and reload
            ' path as the current one.
            Dim calibration As Calibration = _laserHeadSelected.GetCalibrationAutreCouleur()
            ReinitCalibration(calibration)

        Catch ex As Exception
            log.ErrorFormat("CalibrationAutreCouleur: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub


    ''' <summary>
    ''' Reload the current calibration for the selected sensor 
    ''' </summary>
    ''' <param name="sender"> Form object</param>
    ''' <param name="e"> Event object</param>
    Public Sub ReinitialisationCalibration_Click(sender As Object, e As EventArgs) Handles ReinitialisationCalibration.Click

        Try
            Dim calibration As Calibration = _laserHeadSelected.GetCalibrationCourante()
            ReinitCalibration(calibration)
        Catch ex As Exception
            log.ErrorFormat("ReinitialisationCalibration_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub


    ''' <summary>
    ''' Reload the factory calibration for the selected sensor 
    ''' </summary>
    ''' <param name="sender"> Form object</param>
    ''' <param name="e"> Event object</param>

    Private Sub ButtonCalibrationUsine_Click(sender As Object, e As EventArgs) Handles ButtonCalibrationUsine.Click

        Try
            ' A default-constructed Calibration serves as the factory one; it skips
            ' ReinitCalibration, so it is sent even when the head is not online.
            Dim factoryCalibration As New Calibration()
            InitialisationCalibration(factoryCalibration)
            LimitsInBlack()
            Me.Refresh()
        Catch ex As Exception
            log.ErrorFormat("ButtonCalibrationUsine_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

    ' load Calibration  + initialisation du systeme
    Private Sub InitialisationCalibration(calibration As Calibration)

        log.InfoFormat("Calibration init of the head {0}", _laserHeadSelected.TypeTete)
        Me.Cursor = Cursors.WaitCursor
        ' Paired with SurveillanceStart in Finally, so monitoring resumes even when
        ' GoToCalibration throws.
        Form01_appli.SurveillanceStop()
        For Each ctrl As Control In Me.Controls
            ctrl.Enabled = False
        Next
        Me.Refresh()

        Try
            ' A failure is shown with the head type and not rethrown, so callers' Catch blocks
            ' never see it and still reset the limit colours.
            _laserHeadSelected.GoToCalibration(calibration, Nothing)
        Catch ex As Exception
            log.ErrorFormat("InitialisationCalibration: {0}", ex.Message)
            MsgBox(String.Format(My.Resources.Messages.Alert_ImpEffectlareinitialisationdelatete01, _laserHeadSelected.TypeTete, ex.Message), MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' Runs after success or failure, so the labels show where the head actually is.
            InitPositions()
            For Each ctrl As Control In Me.Controls
                ctrl.Enabled = True
            Next
            Form01_appli.SurveillanceStart()
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Returns the result of MoveSelectedAxisTo, or False on HardwareException; any other exception
    ''' still runs Finally and then reaches the click handler's Catch. CInt rounds half to even, so
    ''' a target of 12.5 is sent as 12.
    ''' </summary>
    Private Function MouvementTete(selectedHead As ILaserHead, typeTeteMoteur As TypeMoteurEnum, newConsigne As Double) As Boolean
        Dim res As Boolean

        For Each ctrl As Control In Me.Controls
            ctrl.Enabled = False
        Next
        Me.Cursor = Cursors.WaitCursor
        Form01_appli.SurveillanceStop()

        Try
            res = selectedHead.MoveSelectedAxisTo(typeTeteMoteur, CInt(newConsigne), Nothing)
            ' Waits for the axis to be free before Finally reads positions, so the labels show the
            ' settled position.
            selectedHead.AttenteDisponibilite(typeTeteMoteur, Nothing)
        Catch ex As HardwareException
            log.ErrorFormat("MouvementTete: {0}", ex.Message)
            MsgBox(String.Format(My.Resources.Messages.Alert_Probmateriellorsdudeplacement0, ex.Message), MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            res = False
        Finally
            Form01_appli.SurveillanceStart()
            ' In Finally, so the panel is usable again whatever the move throws.
            InitPositions()

            For Each ctrl As Control In Me.Controls
                ctrl.Enabled = True
            Next

            Me.Cursor = Cursors.Default
        End Try

        Return res
    End Function


    ''' <summary>
    ''' These labels also act as the move buttons; translation shows the rounded encoder value,
    ''' while moves start from the motor value.
    ''' </summary>
    Private Sub InitPositions()

        Try
            If _laserHeadSelected.StatutTete = StatutTeteEnum.Online Then
                PosActuelRotation.Text = _laserHeadSelected.RotationFromMotor.ToString()
                PosActuelTranslation.Text = _laserHeadSelected.XFromEncoderRounded.ToString()
                PosActuelTilt.Text = _laserHeadSelected.TiltFromMotor.ToString()
                Me.Refresh()
            End If
        Catch ex As Exception
            log.ErrorFormat("InitPositions: {0}", ex.Message)
            ' Any failure reading a position is reported as an invalid motor position for this
            ' head.
            MsgBox(String.Format(My.Resources.Messages.Alert_Positionmoteurinvalide, _laserHeadSelected.TypeTete), MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub


    Public Property LaserHeadSelect() As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(ByVal value As ILaserHead)
        End Set
    End Property
    ''' <summary>
    ''' Set from outside the panel; it supplies the offset the three click handlers use.
    ''' </summary>
    Public Property Deplacement() As Integer
        Get
            Return consigne
        End Get
        Set(ByVal value As Integer)
            consigne = value
        End Set
    End Property


    ''' <summary>
    ''' Fills the six limit labels from the head's step bounds; the click handlers check against the
    ''' same head properties, not against these labels.
    ''' </summary>
    Private Sub InitBornes()
        Dim tete As ILaserHead = LaserHeadSelect
        maxTranslation.Text = tete.XStepsMax.ToString()
        minTranslation.Text = tete.XStepsMin.ToString()
        maxRotation.Text = tete.rotStepsMax.ToString()
        minRotation.Text = tete.rotStepsMin.ToString()
        maxTilt.Text = tete.tiltStepsMax.ToString()
        minTilt.Text = tete.tiltStepsMin.ToString()

        Dim calibration As Calibration = tete.GetCalibrationCourante()
        ' Tooltip shows X rounded to 1 decimal, tilt and rotation to 3; e.g. X 12.347 shows as
        ' 12.3.
        ToolTip1.SetToolTip(ReinitialisationCalibration, "Calibration : " + System.Math.Round(CDec(calibration.X), 1).ToString() + "," + System.Math.Round(CDec(calibration.Tilt), 3).ToString() + "," + System.Math.Round(CDec(calibration.Rotation), 3).ToString())
        ' The manual-adjust button only appears for heads that report IsCalibrableAuto.
        BTManualAdjust.Visible = tete.IsCalibrableAuto
    End Sub
    ''' <summary>
    ''' Limits must be filled before positions; call this after construction, before the operator
    ''' uses the panel.
    ''' </summary>
    Public Sub InitTrackBars()

        InitBornes()
        InitPositions()

    End Sub

    Private Sub BTManualAdjust_Click(sender As Object, e As EventArgs) Handles BTManualAdjust.Click
        ' Compares by reference, so only the exact selected instance gets modulation on and every
        ' other head in the list is switched off.
        For Each sensor As ILaserHead In objectTete 'On active la tete que l'on calibre uniquement
            If _laserHeadSelected Is sensor Then
                _laserHeadSelected.ModulationOn()
            Else
                sensor.ModulationOff()
            End If
        Next
        ' Phantom cells for the head's rail address are looked up and lit through the calibration
        ' service.
        Dim config As IList(Of PhantomConfig) = ServiceFactory.Instance.GetConfigurationService().PhantomCommonConfig.GetHeadConfiguration(_laserHeadSelected.RailAdr)
        ServiceFactory.Instance.GetCalibrationService().LightPhantomCells(_laserHeadSelected, config)
    End Sub


    Public Sub New(laserHead As ILaserHead, ByRef listTete As IList(Of ILaserHead), col As Byte)
        ' This call is required by the designer.
        InitializeComponent()
        _laserHeadSelected = laserHead
        ' The list reference is kept, so heads added to or removed from it later are seen by the
        ' manual-adjust button.
        objectTete = listTete
        laserActif = col
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub UserControlCalibrationManuelle_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PosActuelTranslation_Click(sender As Object, e As EventArgs) Handles PosActuelTranslation.Click

        Try
            ' Unlike tilt and rotation, the translation target is clamped by the stepper, and
            ' MouvementTete returns True only when it was. The sign of the target then tells which
            ' limit was reached; a plain move leaves both limits black.
            Dim pos As Double = consigne + _laserHeadSelected.XFromMotor
            ' A clamped move whose target is exactly 0 matches neither branch, so both colours
            ' keep their previous state.
            If MouvementTete(_laserHeadSelected, TypeMoteurEnum.RailX, pos) Then
                If pos < 0 Then
                    minTranslation.ForeColor = Color.Red
                    maxTranslation.ForeColor = Color.Black
                ElseIf pos > 0 Then
                    minTranslation.ForeColor = Color.Black
                    maxTranslation.ForeColor = Color.Red
                End If
            Else
                minTranslation.ForeColor = Color.Black
                maxTranslation.ForeColor = Color.Black
            End If
        Catch ex As Exception
            log.ErrorFormat("Translation_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

    Private Sub PosActuelTilt_Click(sender As Object, e As EventArgs) Handles PosActuelTilt.Click
        Try
            Dim pos As Double = _laserHeadSelected.TiltFromMotor + consigne
            ' A zero offset skips the move and leaves the limit colours as they are.
            If Not consigne.Equals(0) Then
                ' The target is clamped into the head's tilt bounds before moving, e.g. position
                ' 100 with offset -150 and minimum -20 gives -50, so it is sent as -20 and the
                ' minimum turns red.
                If pos < _laserHeadSelected.tiltStepsMin Then
                    pos = _laserHeadSelected.tiltStepsMin
                    minTilt.ForeColor = Color.Red
                    maxTilt.ForeColor = Color.Black
                ElseIf pos > _laserHeadSelected.tiltStepsMax Then
                    pos = _laserHeadSelected.tiltStepsMax
                    minTilt.ForeColor = Color.Black
                    maxTilt.ForeColor = Color.Red
                Else
                    minTilt.ForeColor = Color.Black
                    maxTilt.ForeColor = Color.Black
                End If
                ' The move result is ignored; the colours set above stay even if the move fails.
                MouvementTete(_laserHeadSelected, TypeMoteurEnum.Teta, pos)
            End If
        Catch ex As Exception
            log.ErrorFormat("Tilt_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

    Private Sub PosActuelRotation_Click(sender As Object, e As EventArgs) Handles PosActuelRotation.Click
        Try
            ' Same clamping and colouring as tilt, using the rotation bounds and the Phi motor.
            Dim pos As Double = _laserHeadSelected.RotationFromMotor + consigne
            If Not consigne.Equals(0) Then
                If pos < _laserHeadSelected.rotStepsMin Then
                    pos = _laserHeadSelected.rotStepsMin
                    minRotation.ForeColor = Color.Red
                    maxRotation.ForeColor = Color.Black
                ElseIf pos > _laserHeadSelected.rotStepsMax Then
                    pos = _laserHeadSelected.rotStepsMax
                    minRotation.ForeColor = Color.Black
                    maxRotation.ForeColor = Color.Red
                Else
                    minRotation.ForeColor = Color.Black
                    maxRotation.ForeColor = Color.Black
                End If
                MouvementTete(_laserHeadSelected, TypeMoteurEnum.Phi, pos)
            End If
        Catch ex As Exception
            log.ErrorFormat("Rotation_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub

End Class
