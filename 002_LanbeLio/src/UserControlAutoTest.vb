' A user control that shows the current translation, tilt and rotation positions of one laser
' head, each beside a trackbar. InitTrackBars drives it: it sets each trackbar's range and its
' min/max labels from the head's step limits, then reads each axis and writes the value as text. A
' trackbar moves to that value only when it falls inside the trackbar's range; otherwise the
' trackbar is disabled. The head is supplied to the constructor and held in one field that every
' refresh method reads.
Imports WelviMex.Hardware
Imports log4net
Imports MidaTra.Exceptions

Public Class UserControlAutoTest
    Private _laserHeadSelected As ILaserHead
    Private consigneTranslation As Integer
    Private consigneTilt As Integer
    Private consigneRotation As Integer

    Private Shared log As ILog = LogManager.GetLogger(GetType(UserControlAutoTest))


    Public Sub New(laserHead As ILaserHead)
        InitializeComponent()
        _laserHeadSelected = laserHead

    End Sub
    ''' <summary>
    ''' Affiche les valeurs remontées par les codeurs.
    ''' A chaque fois que l'on bouge un trackBar la procedure
    ''' de refresh est appelée et permet de voir la correspondance
    ''' entre les valeurs des track bar et les valeurs numériques remontées
    ''' codeur
    ''' </summary>
    ''' 
    Public Sub InitPositionsRail()

        log.DebugFormat("Rafraichissement des valeurs de position pour la laserHead : {0}", _laserHeadSelected.TypeTete)

        Dim posEncoder As Integer
        posEncoder = Me._laserHeadSelected.XFromEncoderRounded
        PosActuelTranslation.Text = posEncoder.ToString()

        ' Guards the Value assignment, since a WinForms TrackBar throws when Value is outside
        ' Minimum..Maximum. For example, with a range of 0..5000 and an encoder reading of 5200,
        ' the label shows 5200 and the trackbar is disabled, keeping its previous position.
        If posEncoder <= TrackBarTranslation.Maximum And posEncoder >= TrackBarTranslation.Minimum Then
            TrackBarTranslation.Value = posEncoder
            TrackBarTranslation.Enabled = True
        Else
            TrackBarTranslation.Enabled = False
        End If

    End Sub
    Public Sub InitPositionsTeta()

        log.DebugFormat("Rafraichissement des valeurs de position pour la laserHead : {0}", _laserHeadSelected.TypeTete)

        Dim posMotor As Integer
        ' Tilt comes from the motor position, while translation above comes from the encoder.
        posMotor = Me._laserHeadSelected.TiltFromMotor
        PostActuelleTilt.Text = posMotor.ToString()

        If posMotor <= TrackBarTilt.Maximum And posMotor >= TrackBarTilt.Minimum Then
            TrackBarTilt.Value = posMotor
            TrackBarTilt.Enabled = True
        Else
            TrackBarTilt.Enabled = False
        End If

    End Sub
    Public Sub InitPositionsPhi()

        log.DebugFormat("Rafraichissement des valeurs de position pour la laserHead : {0}", _laserHeadSelected.TypeTete)
        Dim posMotor As Integer
        ' Rotation follows the same pattern: the motor value is always shown as text, and the
        ' trackbar is updated only when the value is in range.
        posMotor = Me._laserHeadSelected.RotationFromMotor
        PosActuelleRotation.Text = posMotor.ToString()

        If posMotor <= TrackBarRotation.Maximum And posMotor >= TrackBarRotation.Minimum Then
            TrackBarRotation.Value = posMotor
            TrackBarRotation.Enabled = True
        Else
            TrackBarRotation.Enabled = False
        End If

    End Sub

    Private Sub AfficheMsg(message As String, msgBoxStyle As MsgBoxStyle, title As String)
        MsgBox(message, msgBoxStyle, title)
    End Sub

    ''' <summary>
    ''' Returns the head given to the constructor, and InitBornes reads the limits through it.
    ''' </summary>
    Public Property LaserHeadSelect As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(value As ILaserHead)
        End Set
    End Property

    ''' <summary>
    ''' Translation labels are filled from the head's values, but the rotation and tilt labels read
    ''' the values back from the trackbars after they are assigned.
    ''' </summary>
    Private Sub InitBornes()
        With LaserHeadSelect
            TrackBarTranslation.Maximum = .XStepsMax
            TrackBarTranslation.Minimum = .XStepsMin
            maxTranslation.Text = .XStepsMax.ToString()
            minTranslation.Text = .XStepsMin.ToString()
            TrackBarRotation.Maximum = .rotStepsMax
            TrackBarRotation.Minimum = .rotStepsMin
            maxRotation.Text = TrackBarRotation.Maximum.ToString()
            minRotation.Text = TrackBarRotation.Minimum.ToString()
            TrackBarTilt.Maximum = .tiltStepsMax
            TrackBarTilt.Minimum = .tiltStepsMin
            maxTilt.Text = TrackBarTilt.Maximum.ToString()
            minTilt.Text = TrackBarTilt.Minimum.ToString()
            ' Runs inside the Try of InitTrackBars, so a HardwareException raised here skips all
            ' three position reads.
            .GetCalibrationCourante()
        End With
    End Sub

    Public Sub InitTrackBars()
        Try
            ' Bounds must be set first so the range checks below compare against this head's
            ' limits. A HardwareException stops the remaining steps, leaving later axes showing
            ' older values, and is shown to the user.
            InitBornes()
            InitPositionsRail()
            InitPositionsTeta()
            InitPositionsPhi()
        Catch ex As HardwareException
            ' The error is logged and then shown to the user, and the control stays usable
            ' afterwards.
            log.ErrorFormat("InitTrackBars: {0}", ex.Message)
            AfficheMsg(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub
End Class
