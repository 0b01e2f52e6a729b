' Drives manual calibration of one laser head's axis through a service. The operator picks a
' number of points and starts, then types a measured position at each point while stepping forward
' or back. Ending plots the uncalibrated error curve next to the interpolation curve, and the
' operator then saves or cancels. Every action runs between SetupAction, which hands the typed
' measurement to the service and disables the buttons, and TeardownAction, which shows the
' service's new index and positions and re-enables buttons by state. isStarted tells both helpers
' which phase is active. LaserHeadAssocie must be set before the form loads, since loading reads
' the head's type and axis limits.
Imports WelviMex.Hardware
Imports WelviMex.Services
Imports ZedGraph

Public Class IHM_EtalonnageManuel

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("IHM_EtalonnageManuel")
    ''' <summary>
    ''' One service instance is taken when the form is built and used by every action; its
    ''' PositionMesure, PositionIndex, PositionConsigne and PositionCount carry the stepping state
    ''' between calls.
    ''' </summary>
    Private etalonnageService As IEtalonnageService = ServiceFactory.Instance.GetEtalonnageService()

    ''' <summary>
    ''' Start refuses fewer points than this, so 2 is rejected and 3 accepted.
    ''' </summary>
    Private Const NOMBREDEPOINTMINIMAL As Integer = 3

    Private _laserHeadSelected As ILaserHead

    ''' <summary>
    ''' The pane's curves draw from graphWithoutCalibration and graphInterpolation, so clearing and
    ''' refilling these lists changes the plot without re-adding curves.
    ''' </summary>
    Private graphWithoutCalibration As PointPairList
    Private graphWithCalibration As PointPairList
    Private graphInterpolation As PointPairList
    ''' <summary>
    ''' Only the overloaded Close sets this; FormClosing cancels every other close request, such as
    ''' the window's close box.
    ''' </summary>
    Private closeForm As Boolean
    ''' <summary>
    ''' True between a confirmed Start and a successful End; it decides whether SetupAction reads
    ''' the measurement box and which buttons TeardownAction restores.
    ''' </summary>
    Private isStarted As Boolean = False


    Public Property LaserHeadAssocie As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(value As ILaserHead)
            _laserHeadSelected = value
        End Set
    End Property

    Private Sub Btn_Annuler_Click(sender As Object, e As EventArgs) Handles Btn_Annuler.Click

        Dim continuer As Boolean = True

        ' The save button is enabled only after End has produced curves, so here it means a
        ' finished calibration has not been recorded yet; answering No keeps the form open.
        If Me.Btn_Sauvegarder.Enabled Then

            Dim reponse = MsgBox(My.Resources.Messages.Alert_Attentionvousnavezpassauvegardelacalibrationquitter, vbYesNo Or vbQuestion, "Confirmation")

            continuer = MsgBoxResult.Yes.Equals(reponse)

        End If

        If continuer Then
            Form01_appli.SurveillanceStop()
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Calls ChargementEtalonnage on the hardware system and restores the laser colours
                ' before closing; on error the form stays open, and the Finally still restarts
                ' surveillance and resets the cursor.
                WelviMex.Hardware.HitSystem.Instance.ChargementEtalonnage()
                WelviMex.Hardware.HitSystem.Instance.SwitchAllLaserToInitialColor()

                Me.Close()
            Catch ex As Exception
                log.ErrorFormat("B_Sauvegarder_Click: {0}", ex.Message)
                MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
            Finally
                Form01_appli.SurveillanceStart()
                Me.Cursor = Cursors.Default
            End Try
        End If


    End Sub

    Private Sub Btn_Sauvegarder_Click(sender As Object, e As EventArgs) Handles Btn_Sauvegarder.Click


        Form01_appli.SurveillanceStop()

        Me.Cursor = Cursors.WaitCursor

        Try
            ' The linearization is recorded only here, and the form closes only if recording
            ' succeeds; otherwise the error is shown and the form stays open.
            Me.LaserHeadAssocie.AxisLinearization.Record()
            MsgBox(My.Resources.Messages.Confirm_etalonnageabieneteenregistre)
            WelviMex.Hardware.HitSystem.Instance.SwitchAllLaserToInitialColor()
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("Btn_Sauvegarder_Click: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            Form01_appli.SurveillanceStart()
            Me.Cursor = Cursors.Default
        End Try



    End Sub

    Private Sub IHM_EtalonnageManuel_Load(sender As Object, e As EventArgs) Handles Me.Load

        Form01_appli.SurveillanceStop()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Reads the head's type, so _laserHeadSelected must not be Nothing at this point.
            Me.Text = My.Resources.Messages.WinTitleManualAxisCalib & " " & _laserHeadSelected.TypeTete
            TB_positionIndex.Text = ""
            TB_positionAxe.Text = ""
            TB_positionMesure.Text = ""
            TB_positionIndex.ReadOnly = True
            TB_positionAxe.ReadOnly = True
            TB_positionMesure.ReadOnly = True
            Btn_start.Enabled = True
            Btn_end.Enabled = False
            Btn_previous.Enabled = False
            Btn_next.Enabled = False
            Btn_Annuler.Enabled = True
            Btn_Sauvegarder.Enabled = False
            TB_nbrePoint.ReadOnly = False
            ' GraphInit must run first because it creates the lists that FillGraphInterpolation
            ' clears.
            GraphInit()
            FillGraphInterpolation(etalonnageService.GetInterpolationCurve(LaserHeadAssocie))
            isStarted = False
        Catch ex As Exception
            log.ErrorFormat("IHM_EtalonnageManuel_Load: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            Form01_appli.SurveillanceStart()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub Btn_start_Click(sender As Object, e As EventArgs) Handles Btn_start.Click


        Try
            ' CInt throws on text that is not a number; the catch shows the error, and
            ' TeardownAction re-enables Start because isStarted is still False.
            Dim nombreDePoint As Integer = CInt(TB_nbrePoint.Text)

            If nombreDePoint < NOMBREDEPOINTMINIMAL Then

                MsgBox(My.Resources.Messages.Alert_EtalonnageNombreDePoint, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)

            Else
                etalonnageService.PrepareEtalonnageManuel(LaserHeadAssocie)
                ' isStarted is still False here, so SetupAction reads no measurement and only
                ' locks the buttons during preparation and confirmation.
                SetupAction()
                Dim reponse = MsgBox(My.Resources.Messages.Alert_VeuillezPositionercorrectementLaregle, vbYesNo Or vbQuestion, "Confirmation")

                ' Answering No leaves isStarted False, so TeardownAction offers Start again.
                If MsgBoxResult.Yes.Equals(reponse) Then
                    etalonnageService.StartEtalonnageManuel(Me.LaserHeadAssocie, nombreDePoint)
                    isStarted = True
                    TB_nbrePoint.ReadOnly = True
                    TB_positionMesure.ReadOnly = False
                End If

            End If
        Catch ex As Exception
            log.ErrorFormat($"Bt_start_Click: {ex.Message}")
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try

    End Sub


    Private Sub Btn_end_Click(sender As Object, e As EventArgs) Handles Btn_end.Click

        Try
            SetupAction()
            ' SetupAction runs while isStarted is True, so the last typed measurement reaches the
            ' service before it ends; a bad value throws there, and the session stays open with
            ' its buttons restored.
            Dim curves As Double(,) = etalonnageService.EndEtalonnageManuel(LaserHeadAssocie)
            ' The measured curve resets the Y limits first, and the interpolation fill can then
            ' only widen them.
            FillGraphWithoutCalibration(curves)
            FillGraphInterpolation(etalonnageService.GetInterpolationCurve(LaserHeadAssocie))
            isStarted = False
            TB_nbrePoint.ReadOnly = False
            TB_positionMesure.ReadOnly = True
            ' Only a successful End enables saving.
            Btn_Sauvegarder.Enabled = True
        Catch ex As Exception
            log.ErrorFormat("Btn_end_Click: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try

    End Sub

    Private Sub Btn_previous_Click(sender As Object, e As EventArgs) Handles Btn_previous.Click

        Try
            SetupAction()
            ' SetupAction hands over the typed measurement before the step, and TeardownAction
            ' then displays the new point.
            etalonnageService.PreviousEtalonnageManuel(Me.LaserHeadAssocie)
        Catch ex As Exception
            log.ErrorFormat("Btn_previous_Click: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try

    End Sub

    Private Sub Btn_next_Click(sender As Object, e As EventArgs) Handles Btn_next.Click

        Try
            SetupAction()
            etalonnageService.NextEtalonnageManuel(Me.LaserHeadAssocie)
        Catch ex As Exception
            log.ErrorFormat("Btn_next_Click: {0}", ex.Message)
            MsgBox(ex.Message, vbCritical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try

    End Sub

    Private Sub IHM_EtalonnageManuel_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not closeForm Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shadows the base Close so that calls in this class raise the flag that lets FormClosing
    ''' pass, then clears it so later close requests are cancelled again.
    ''' </summary>
    Public Overloads Sub Close()
        Me.closeForm = True
        MyBase.Close()
        Me.closeForm = False
    End Sub

    Private Sub GraphInit()

        With Me.graph.GraphPane
            ' Titres
            .IsFontsScaled = False
            .Title.IsVisible = False

            ' Légende
            .Border.IsVisible = False
            .Legend.IsVisible = True

            ' Axe des abcisses
            .XAxis.IsVisible = True
            .XAxis.Scale.MajorStep = 50
            .XAxis.Scale.MinorStep = 10
            ' The X range follows the head's metric limits; Y starts at ±2 mm and is resized when
            ' curves are filled.
            .XAxis.Scale.Min = LaserHeadAssocie.XMinMetric
            .XAxis.Scale.Max = LaserHeadAssocie.XMaxMetric
            .XAxis.Scale.FontSpec.Size = 10
            .XAxis.Scale.IsVisible = True
            .XAxis.MajorTic.IsOutside = True
            .XAxis.Title.Text = "Position (mm)"
            .XAxis.Title.FontSpec.Size = 10

            ' Axe des ordonnées
            .YAxis.Scale.MajorStep = 1
            .YAxis.Scale.MinorStep = 0.1
            .YAxis.Scale.FontSpec.Size = 10
            .YAxis.Scale.Min = -2
            .YAxis.Scale.Max = 2
            .YAxis.Scale.Align = AlignP.Center
            .YAxis.MinorTic.IsOpposite = False
            .YAxis.MinorTic.IsInside = False
            .YAxis.MinorTic.IsOutside = False
            .YAxis.MajorTic.IsOpposite = False
            .YAxis.MajorTic.IsInside = True
            .YAxis.MajorTic.IsOutside = False
            .YAxis.MajorGrid.IsVisible = True
            .YAxis.Title.IsVisible = True
            .YAxis.Title.Text = "Error (mm)"
            .YAxis.Title.FontSpec.Size = 10
            .YAxis.Color = Color.Red
            .YAxis.IsAxisSegmentVisible = False
            .YAxis.IsVisible = True

            ' Déclaration des séries de points
            graphWithoutCalibration = New PointPairList
            graphWithCalibration = New PointPairList
            graphInterpolation = New PointPairList

            ' Supprimer les courbes existantes
            .CurveList.Clear()

            ' Ajout des courbes
            Dim curveWithoutCalibration As LineItem = .AddCurve(My.Resources.Messages.Etalonnage_WithoutAxisCalibration, graphWithoutCalibration, Color.Red, SymbolType.Circle)
            curveWithoutCalibration.Line.Width = 2
            curveWithoutCalibration.Symbol.Size = 3
            curveWithoutCalibration.Symbol.Fill = New Fill(curveWithoutCalibration.Color)
            curveWithoutCalibration.IsY2Axis = False

            ' The interpolation is drawn as a green line without symbols, unlike the measured
            ' errors, which appear as filled red dots.
            Dim curveInterpolation As LineItem = .AddCurve(My.Resources.Messages.Etalonnage_Interpolation, graphInterpolation, Color.Green, SymbolType.Circle)
            curveInterpolation.Line.Width = 2
            curveInterpolation.IsY2Axis = False
            curveInterpolation.Symbol.IsVisible = False

        End With

        ' AxisChange recalculates the axes after configuration, and each fill method repeats the
        ' call.
        graph.AxisChange()

    End Sub

    Private Sub GraphClear()
        ' Empties only the measured series, leaving the interpolation curve and the axis limits
        ' unchanged.
        graphWithoutCalibration.Clear()
        graph.AxisChange()
        graph.Refresh()
    End Sub

    Private Sub FillGraphWithoutCalibration(curves As Double(,))

        ' The limits start at ±2, so the axis never shrinks below that range. With errors from
        ' -0.5 to 3.0, minY stays -2 and maxY becomes 3.0, which gives limits of -2.2 and 3.3
        ' after the 10% margin.
        Dim minY As Double = -2
        Dim maxY As Double = 2

        graphWithoutCalibration.Clear()

        ' Each row of curves is one point: column 0 holds the position and column 1 the error.
        For i As Integer = 0 To curves.GetLength(0) - 1
            graphWithoutCalibration.Add(curves(i, 0), curves(i, 1))

            If curves(i, 1) < minY Then
                minY = curves(i, 1)
            End If

            If curves(i, 1) > maxY Then
                maxY = curves(i, 1)
            End If

        Next

        With Me.graph.GraphPane
            ' These replace the previous limits outright, unlike FillGraphInterpolation, which
            ' only widens them.
            .YAxis.Scale.Min = minY * 1.1
            .YAxis.Scale.Max = maxY * 1.1
        End With

        graph.AxisChange()

    End Sub

    Private Sub FillGraphInterpolation(curves As Double(,))

        Dim minY As Double = -2
        Dim maxY As Double = 2

        graphInterpolation.Clear()

        For i As Integer = 0 To curves.GetLength(0) - 1
            graphInterpolation.Add(curves(i, 0), curves(i, 1))

            If curves(i, 1) < minY Then
                minY = curves(i, 1)
            End If

            If curves(i, 1) > maxY Then
                maxY = curves(i, 1)
            End If
        Next

        With Me.graph.GraphPane
            ' Limits only grow. If the measured fill set the maximum to 3.3 and the interpolation
            ' peaks at 2.5 (2.75 with margin), 3.3 stays. At Load this combines with GraphInit's
            ' ±2, giving at least ±2.2.
            .YAxis.Scale.Min = Math.Min(.YAxis.Scale.Min, minY * 1.1)
            .YAxis.Scale.Max = Math.Max(.YAxis.Scale.Max, maxY * 1.1)
        End With

        graph.AxisChange()

    End Sub

    Private Sub SetupAction()

        If isStarted Then
            ' A decimal comma is read as a point, so "12,5" and "12.5" both give 12.5; an empty box
            ' throws. The caller catches the error and the step does not happen.
            etalonnageService.PositionMesure = Double.Parse(Me.TB_positionMesure.Text.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
            TB_positionMesure.ReadOnly = True
        End If

        Btn_end.Enabled() = False
        Btn_next.Enabled() = False
        Btn_previous.Enabled() = False
        Btn_start.Enabled() = False
        Btn_Annuler.Enabled() = False
        Btn_Sauvegarder.Enabled() = False
        ' Repaints the disabled buttons before the service call runs synchronously on the UI
        ' thread.
        Refresh()

    End Sub

    Private Sub TeardownAction()

        ' SetupAction leaves Previous and Next disabled, and they return only where the index
        ' allows: with a PositionCount of 5, index 0 enables only Next, index 4 only Previous, and
        ' 1 to 3 both.
        If isStarted Then
            TB_positionIndex.Text = Me.etalonnageService.PositionIndex.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Setpoint and measurement are shown rounded to two decimals with a point separator,
            ' the format SetupAction parses back.
            TB_positionAxe.Text = Math.Round(Me.etalonnageService.PositionConsigne, 2).ToString(Globalization.CultureInfo.InvariantCulture)
            TB_positionMesure.Text = Math.Round(Me.etalonnageService.PositionMesure, 2).ToString(Globalization.CultureInfo.InvariantCulture)
            TB_positionMesure.ReadOnly = False
            Btn_end.Enabled = True
            If Me.etalonnageService.PositionIndex > 0 Then
                Btn_previous.Enabled = True
            End If
            If Me.etalonnageService.PositionIndex < Me.etalonnageService.PositionCount - 1 Then
                Btn_next.Enabled = True
            End If
        Else
            ' Outside a session only Start and Cancel come back; Save keeps whatever state End or
            ' SetupAction left it in.
            Btn_start.Enabled = True
        End If

        Btn_Annuler.Enabled() = True
        Refresh()

    End Sub

End Class
