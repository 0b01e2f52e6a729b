' Lets an operator adjust each laser head's calibration by hand and save the result. On load it
' stores a baseline of the current calibrations, sends the system to its calibration position, and
' stacks one UserControlCalibrationManuelle per head. A shared step value in Consigne, typed or
' taken from the step buttons, is pushed to every child control, and the step buttons' signs are
' kept matching Consigne's sign. Saving reads each present head's translation, tilt and rotation
' from its child, stores them through the calibration service and reports against the baseline.
' Quitting compares motor positions with the current calibration and asks for confirmation before
' raising CloseUserControl. Option Compare Text makes string comparisons case-insensitive.
Option Compare Text

Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services

Public Class UserControlCalibrationManuelleContainer
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("UserControlCalibrationManuelleContainer")

    ''' <summary>
    ''' Baseline calibrations, read at load and again after each save attempt, handed to
    ''' GenererRapportCalibration as the reference for deviations.
    ''' </summary>
    Private listCurrentCalib As IDictionary(Of ILaserHead, IList(Of Calibration))
    Private controleQualite As IControleQualiteService = ServiceFactory.Instance.CreateControleQualiteService()
    Public Event CloseUserControl()
    Private CalibrationService As ICalibrationService = ServiceFactory.Instance.GetCalibrationService()
    Private objectTete As IList(Of ILaserHead)

    Public Sub New(ByVal objectTete As IList(Of ILaserHead))
        InitializeComponent()
        Me.objectTete = objectTete
    End Sub

    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub

    '=======================================================
    'Gestion du formulaire
    '=======================================================
    Private Sub CalibManuelleLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            controleQualite.SystemUserCourant = ServiceFactory.Instance.CreateUtilisateurService().CurrentUser
            ' Récupération de la calibration pour vérification plus tard
            listCurrentCalib = CalibrationService.GetCurrentCalibrationsMap()
            'Aller en position de calibration
            HitSystem.Instance.GoToCalibration()
            'Créer les contôles
            Me.SuspendLayout()
            ' The first child sits 6 px from the left and 4 px below Label1, and each InitControl
            ' call moves previousPoint down by that child's height.
            previousPoint = New Point(6, Label1.Location.Y + Label1.Height + 4)

            userControlCalibManuel.Clear()
            If objectTete IsNot Nothing Then
                Dim zebra As Boolean = True
                For Each laserHead As ILaserHead In objectTete
                    ' Alternates the shades: the first head gets 235, the second 245, the third
                    ' 235 again.
                    InitControl(laserHead, IIf(zebra, Color.FromArgb(235, 235, 235), Color.FromArgb(245, 245, 245)))
                    zebra = Not zebra
                Next
            End If

            Me.ResumeLayout()
            Application.DoEvents()

        Catch ex As Exception
            log.ErrorFormat("CalibManuelleLoad: {0}", ex.Message)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Consigne_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Consigne.TextChanged
        ' The left side is True when Consigne is not negative (empty or no leading "-"), and the
        ' right side is True when Button1 is not negative. Button1 is the sign reference for all
        ' eight buttons, so a mismatch flips them all. For example, Consigne "-10" with Button1
        ' "5" gives False Xor True, and Button1 becomes "-5".
        If (Consigne.Text.Length = 0 OrElse Not Consigne.Text(0) = "-") Xor Not Button1.Text(0) = "-" Then
            InvertAllButtons()
        End If
        Dim val As Integer = 0
        ' Text that does not parse, such as a lone "-", sends a step of 0.
        If Not Integer.TryParse(Consigne.Text, val) Then
            val = 0
        End If
        ' Only direct children of this control are reached, which is where InitControl adds them.
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is UserControlCalibrationManuelle Then
                DirectCast(ctrl, UserControlCalibrationManuelle).Deplacement = val
            End If
        Next
    End Sub

    '=======================================================
    'Gestion des controles
    '=======================================================
    Private previousPoint As Point
    Private userControlCalibManuel As New List(Of UserControlCalibrationManuelle)

    Public Sub InitControl(ByVal laserHead As ILaserHead, ByVal backColor As Color)
        Try
            ' The child receives its own head, the full head list and that head's active laser
            ' colour.
            Dim userCtrl As New UserControlCalibrationManuelle(laserHead, objectTete, laserHead.LaserActif)
            'Définit sa position en dessous de celui qu'on vient d'ajouter
            userCtrl.Location = Me.previousPoint
            userCtrl.NomLaser.Text = laserHead.TypeTete
            userCtrl.BackColor = backColor
            userCtrl.InitTrackBars()
            ' A head that is not online gets a disabled control and no laser image. The image is
            ' set only for online heads whose active laser is red or green.
            If laserHead.StatutTete <> StatutTeteEnum.Online Then
                userCtrl.Enabled = False
            Else
                If laserHead.LaserActif.Equals(CouleurLaser.ROUGE) Then
                    userCtrl.ImageLaser.BackgroundImage = My.Resources.LaserRed
                ElseIf laserHead.LaserActif.Equals(CouleurLaser.VERT) Then
                    userCtrl.ImageLaser.BackgroundImage = My.Resources.LaserGreen
                End If
            End If
            ' Default step until Consigne changes and overwrites it on every child.
            userCtrl.Deplacement = 50
            'Ajoute le control
            Me.Controls.Add(userCtrl)
            userControlCalibManuel.Add(userCtrl)
            'Déclare le nouveau point de coordonnées
            Me.previousPoint = New Point(userCtrl.Location.X, userCtrl.Location.Y + userCtrl.Height)
            Me.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            log.ErrorFormat("InitControl: {0}", ex.Message)
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Property Panel As Panel

    ''' <summary>
    ''' Returns the live list of children, and the setter discards its value.
    ''' </summary>
    Public Property ListUserControl As List(Of UserControlCalibrationManuelle)
        Get
            Return userControlCalibManuel
        End Get
        Set(value As List(Of UserControlCalibrationManuelle))
        End Set
    End Property

    '=======================================================
    'Service
    '=======================================================

    Private Sub SaveCalibration_Click(sender As Object, e As EventArgs) Handles SaveCalibration.Click
        Try
            ' Remplir la map avec les valeurs entrées par l'utilisateur
            For Each ctrl As UserControlCalibrationManuelle In userControlCalibManuel
                Dim head As ILaserHead = ctrl.LaserHeadSelect

                ' Heads without PresenceTete keep their existing calibration. A non-numeric
                ' position text makes CInt throw and jumps to the handler before
                ' EnregistreCalibration runs, but heads earlier in the loop have already had
                ' SetCalibration called.
                If head.PresenceTete Then
                    Dim calibr As New Calibration
                    calibr.X = CInt(ctrl.PosActuelTranslation.Text)
                    calibr.Tilt = CInt(ctrl.PosActuelTilt.Text)
                    calibr.Rotation = CInt(ctrl.PosActuelRotation.Text)
                    head.SetCalibration(ctrl.laserActif, calibr)
                End If
            Next

            ' Enregistrer les calibrations
            If CalibrationService.EnregistreCalibration(HitSystem.Instance.TetesMap.Values) Then
                MsgBox(My.Resources.Messages.Alert_Calibrationcorrectementenregistree, MsgBoxStyle.Information)
                ' Générer un rapport d'anomalie si déviation par rapport à calibration d'usine
                controleQualite.GenererRapportCalibration(HitSystem.Instance, listCurrentCalib, False)
            Else
                MsgBox(My.Resources.Messages.Alert_Problèmelorsdelenregistrementdelacalibration, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            End If

            ' Reinitialises the track bars whether or not the save succeeded.
            For Each userCtrl As UserControlCalibrationManuelle In userControlCalibManuel
                userCtrl.InitTrackBars()
            Next

            ' Renews the baseline so the next report compares against what is now current.
            listCurrentCalib = CalibrationService.GetCurrentCalibrationsMap()
            Me.Refresh()
        Catch ex As Exception
            log.Error(ex)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Quitter.Click
        Try
            Dim modif As Boolean = Check_Modifications()
            Dim isQuit As Boolean = Not modif
            If modif Then
                Dim result = MsgBox(My.Resources.Messages.Alert_Attentionvousnavezpassauvegardelacalibrationquitter, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirmation")
                isQuit = result = MsgBoxResult.Yes
            End If
            If isQuit Then
                If modif Then
                    ' This runs only when changes existed and the user confirmed leaving, so the
                    ' system is sent to the calibration position once more before closing.
                    HitSystem.Instance.GoToCalibration()
                End If
                Me.Refresh()
                RaiseCloseUserControl()
            End If
        Catch ex As Exception
            log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            ' The close event is still raised after an error, so a failure does not leave the
            ' panel open.
            RaiseCloseUserControl()
        End Try
    End Sub

    ''' <summary>
    ''' For each head it turns modulation off (even for absent heads), then compares the translation
    ''' through IsAtPosition and the tilt and rotation through motor readings against
    ''' GetCalibrationCourante. One mismatch is enough to report a change. A head that throws is
    ''' marked InError and the loop continues. A missing calibration file always counts as a change.
    ''' </summary>
    Public Function Check_Modifications() As Boolean
        Dim modif As Boolean = False

        For Each head As ILaserHead In objectTete
            Try
                head.ModulationOff()
                Dim calibCourante As Calibration = head.GetCalibrationCourante
                If head.PresenceTete Then
                    If Not head.IsAtPosition(calibCourante.X) Then
                        modif = True
                    ElseIf head.TiltFromMotor <> calibCourante.Tilt Then
                        modif = True
                    ElseIf head.RotationFromMotor <> calibCourante.Rotation Then
                        modif = True
                    End If
                End If
            Catch
                head.StatutTete = StatutTeteEnum.InError
            End Try
        Next

        If Not CalibrationService.CalibrationFileFound Then
            modif = True
        End If

        Return modif
    End Function

    Private hasModifications As Boolean

    '=======================================================
    'Autre service
    '=======================================================

    Private Sub ButtonStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click
        ' Copies the button's signed text into Consigne. The TextChanged handler then distributes
        ' the value and keeps the signs aligned.
        Consigne.Text = CType(sender, Button).Text
    End Sub

    Private Sub InvertVal(ByVal but As Button)
        ' Toggles a leading "-": "10" becomes "-10" and "-10" becomes "10".
        If but.Text(0) = "-" Then
            but.Text = but.Text.Substring(1)
        Else
            but.Text = "-" & but.Text
        End If
    End Sub

    Private Sub InvertAllButtons()
        InvertVal(Button1)
        InvertVal(Button2)
        InvertVal(Button3)
        InvertVal(Button4)
        InvertVal(Button5)
        InvertVal(Button6)
        InvertVal(Button7)
        InvertVal(Button8)
    End Sub


    Private Sub ButtonPlusMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlusMinus.Click
        If Consigne.Text.Length > 0 Then
            If Consigne.Text(0) = "-" Then
                Consigne.Text = Consigne.Text.Substring(1)
            Else
                Consigne.Text = "-" & Consigne.Text
            End If
        Else
            ' An empty box becomes "-", which parses as a step of 0 until digits follow.
            Consigne.Text = "-"
        End If
    End Sub

    Private Sub ButtonDivis2_Click(sender As Object, e As EventArgs) Handles ButtonDivis2.Click
        Dim val As Integer
        If Integer.TryParse(Consigne.Text, val) Then
            ' The "/" operator gives a Double, and CInt rounds halves to even: 5 gives 2 and 3
            ' gives 2. The sign toggle that follows also inverts the result, so "10" becomes "5"
            ' and then "-5".
            Consigne.Text = CInt(val / 2).ToString
            ButtonPlusMinus_Click(sender, e)
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' After confirmation, each child runs CalibrationAutreCouleur for its own head.
        If Windows.Forms.DialogResult.Yes = MessageBox.Show(My.Resources.Messages.Alert_ConfirmColorCopy, "Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
            For Each uc As UserControlCalibrationManuelle In userControlCalibManuel
                uc.CalibrationAutreCouleur()
            Next
        End If
    End Sub

End Class
