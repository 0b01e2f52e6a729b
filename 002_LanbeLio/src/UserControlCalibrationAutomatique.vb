' A user control that shows a laser head's stored red and green calibration (translation X, tilt,
' rotation) beside a proposed new calibration, and colours each new value red when it differs from
' the stored one. The constructor reads the head and may lock one colour out based on
' OnlyOneDiode. It then fills in the stored values. The _disred and _disgreen flags are shared by
' the constructor, the Disable methods, the main checkbox handler and the colour queries, so a
' locked colour stays off whenever CB_Materiel is toggled. Callers empty the new values with
' ClearNouvelleCalibration and fill them one colour at a time with FillNouvelleCalibration.
Imports WelviMex

Public Class UserControlCalibrationAutomatique
    Private _laserHead As WelviMex.Hardware.ILaserHead
    ''' <summary>
    ''' When True, red cannot be enabled by the main checkbox handler and IsRedChecked reports
    ''' False; _disgreen plays the same role for green.
    ''' </summary>
    Private _disred As Boolean
    Private _disgreen As Boolean

    Public Sub New(laserHead As WelviMex.Hardware.ILaserHead)
        _laserHead = laserHead


        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' The main checkbox caption shows the head's TypeTete.
        CB_Materiel.Text = laserHead.TypeTete

        _disred = False
        _disgreen = False
        ' A value of 1 locks out green and 2 locks out red; any other value leaves both colours
        ' available. The box is also unchecked so no stale check remains.
        Select Case laserHead.OnlyOneDiode
            Case 1
                _disgreen = True
                CB_Vert.Checked = False
                CB_Vert.Enabled = False
            Case 2
                _disred = True
                CB_Rouge.Checked = False
                CB_Rouge.Enabled = False
            Case Else

        End Select

        ' This must run after InitializeComponent, because it writes to the designer's text boxes.
        InitAncienneCalibration()

    End Sub
    Public Sub InitAncienneCalibration()

        Dim calibrationR As Calibration = _laserHead.GetCalibration(CouleurLaser.ROUGE)
        Dim calibrationV As Calibration = _laserHead.GetCalibration(CouleurLaser.VERT)

        TB_Translation_Rouge.Text = calibrationR.X.ToString
        TB_Tilt_Rouge.Text = calibrationR.Tilt.ToString
        TB_Rotation_Rouge.Text = calibrationR.Rotation.ToString

        TB_Translation_Vert.Text = calibrationV.X.ToString
        TB_Tilt_Vert.Text = calibrationV.Tilt.ToString
        TB_Rotation_Vert.Text = calibrationV.Rotation.ToString

    End Sub
    Public Sub ClearNouvelleCalibration()

        TB_New_Translation_Rouge.Text = String.Empty
        TB_New_Tilt_Rouge.Text = String.Empty
        TB_New_Rotation_Rouge.Text = String.Empty
        TB_New_Translation_Vert.Text = String.Empty
        TB_New_Tilt_Vert.Text = String.Empty
        TB_New_Rotation_Vert.Text = String.Empty


    End Sub
    ''' <summary>
    ''' The current calibration comes from the laserHead argument, not the field. A couleur equal to
    ''' ROUGE fills the red boxes, and any other value fills the green ones. For example, if the
    ''' current X is 10 and the new X is 12, the translation box turns red; if the tilts are equal,
    ''' the tilt box stays black.
    ''' </summary>
    Public Sub FillNouvelleCalibration(laserHead As Hardware.ILaserHead, calibrationNouvelle As Calibration, couleur As Integer)
        Dim calibrationCourante As Calibration
        calibrationCourante = laserHead.GetCalibration(couleur)
        If couleur = CouleurLaser.ROUGE Then
            TB_New_Translation_Rouge.Text = calibrationNouvelle.X.ToString
            TB_New_Tilt_Rouge.Text = calibrationNouvelle.Tilt.ToString
            TB_New_Rotation_Rouge.Text = calibrationNouvelle.Rotation.ToString
            If calibrationCourante.X <> calibrationNouvelle.X Then
                TB_New_Translation_Rouge.ForeColor = Color.Red
            Else
                TB_New_Translation_Rouge.ForeColor = Color.Black
            End If


            If calibrationCourante.Tilt <> calibrationNouvelle.Tilt Then
                TB_New_Tilt_Rouge.ForeColor = Color.Red
            Else
                TB_New_Tilt_Rouge.ForeColor = Color.Black
            End If

            If calibrationCourante.Rotation <> calibrationNouvelle.Rotation Then
                TB_New_Rotation_Rouge.ForeColor = Color.Red
            Else
                TB_New_Rotation_Rouge.ForeColor = Color.Black
            End If
        Else
            TB_New_Translation_Vert.Text = calibrationNouvelle.X.ToString
            TB_New_Tilt_Vert.Text = calibrationNouvelle.Tilt.ToString
            TB_New_Rotation_Vert.Text = calibrationNouvelle.Rotation.ToString
            If calibrationCourante.X <> calibrationNouvelle.X Then
                TB_New_Translation_Vert.ForeColor = Color.Red
            Else
                TB_New_Translation_Vert.ForeColor = Color.Black
            End If


            If calibrationCourante.Tilt <> calibrationNouvelle.Tilt Then
                TB_New_Tilt_Vert.ForeColor = Color.Red
            Else
                TB_New_Tilt_Vert.ForeColor = Color.Black
            End If

            If calibrationCourante.Rotation <> calibrationNouvelle.Rotation Then
                TB_New_Rotation_Vert.ForeColor = Color.Red
            Else
                TB_New_Rotation_Vert.ForeColor = Color.Black
            End If
        End If


    End Sub
    Public Property LaserHead As WelviMex.Hardware.ILaserHead
        Get
            Return _laserHead

        End Get
        Set(value As WelviMex.Hardware.ILaserHead)
            _laserHead = value

        End Set
    End Property


    Public Property CheckBoxVerrouille As Boolean
        Get
            ' Locking means disabling CB_Materiel, so the property is the inverse of its Enabled
            ' state.
            Return Not CB_Materiel.Enabled
        End Get
        Set(value As Boolean)
            CB_Materiel.Enabled = Not value
        End Set
    End Property


    Public Function IsChecked() As Boolean
        Return CB_Materiel.Checked

    End Function
    Public Function IsRedChecked() As Boolean
        ' A locked colour reads as unchecked even if its box was left checked.
        Return CB_Rouge.Checked And Not _disred
    End Function
    Public Function IsGreenChecked() As Boolean
        Return CB_Vert.Checked And Not _disgreen
    End Function

    Private Sub CB_Materiel_CheckedChanged(sender As Object, e As EventArgs) Handles CB_Materiel.CheckedChanged

        If CB_Materiel.Checked = True Then
            ' Re-enabling honours the lock flags, so a locked colour stays disabled.
            CB_Rouge.Enabled = Not _disred
            CB_Vert.Enabled = Not _disgreen
        Else
            CB_Rouge.Enabled = False
            CB_Vert.Enabled = False

        End If
    End Sub
    Public Sub DisableRed(dis As Boolean)
        ' Because of the OR, passing False cannot unlock red when OnlyOneDiode is 2. The check
        ' state of the box is left unchanged; only Enabled is updated.
        _disred = dis Or LaserHead.OnlyOneDiode = 2
        CB_Rouge.Enabled = CB_Materiel.Checked And Not _disred
    End Sub
    Public Sub DisableGreen(dis As Boolean)
        ' Because of the OR, passing False cannot unlock green when OnlyOneDiode is 1. The box is
        ' enabled only while CB_Materiel is checked.
        _disgreen = dis Or LaserHead.OnlyOneDiode = 1
        CB_Vert.Enabled = CB_Materiel.Checked And Not _disgreen
    End Sub

End Class
