' Runs an axis calibration or a validation run on the selected laser head through the calibration
' service, then plots the resulting error curves on a ZedGraph chart. The calibrate and validate
' handlers share one sequence. SetupAction locks the buttons, the head moves to its start
' position, the operator confirms, and the service runs with AvancementEtalonner as its progress
' callback. TeardownAction then unlocks the buttons in a Finally block. The stopping flag links
' the stop button to that callback. LaserHeadAssocie must be set before the form loads, and the
' form closes only through its own Close overload.
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports log4net
Imports ZedGraph
Imports System.Windows.Forms

Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services

Public Class IHM_AjouterEtalonnage

    Private ReadOnly log As ILog = LogManager.GetLogger("IHM_AjouterEtalonnage")

    Private _laserHeadSelected As ILaserHead

    ''' <summary>
    ''' Fetched once when the form is built; every handler and graph fill uses this same instance.
    ''' </summary>
    Private etalonnageService As IEtalonnageService = ServiceFactory.Instance().GetEtalonnageService()

    ''' <summary>
    ''' Demande d'arreter le process en cours
    ''' </summary>
    Private stopping As Boolean

    ''' <summary>
    ''' GraphInit creates these lists and binds them to the chart curves, and the fill methods clear
    ''' and refill the same instances, so the curves update without being added again.
    ''' </summary>
    Private graphWithoutCalibration As PointPairList
    Private graphWithCalibration As PointPairList
    Private graphInterpolation As PointPairList

    ''' <summary>
    ''' True only while the Close overload runs; FormClosing cancels every other close request.
    ''' </summary>
    Private closeForm As Boolean

    Public Property LaserHeadAssocie() As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(ByVal value As ILaserHead)
            _laserHeadSelected = value
        End Set
    End Property

    Private Sub B_Etalonner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Etalonner.Click

        Dim progressDelegate As ProcessProgressDelegate = AddressOf AvancementEtalonner
        Dim nbPoints As Integer


        ' CInt throws on text that is not numeric, so the handler returns before any hardware
        ' moves; numeric text is rounded to even, so "10.5" gives 10 and "11.5" gives 12.
        Try
            nbPoints = CInt(TB_NB_Points.Text)
        Catch ex As Exception
            MsgBox(My.Resources.Messages.Alert_Veuillezentrerunnombredepointsentier)
            Return
        End Try

        Try

            ' From here on, every Return still runs the Finally block, so TeardownAction restores
            ' the buttons and surveillance even when the move fails or the operator answers No.
            SetupAction()

            If Not etalonnageService.GotoAxisCalStartPos(LaserHeadAssocie, progressDelegate) Then
                Return
            End If
            Dim rep As MsgBoxResult = MsgBox(My.Resources.Messages.Alert_veuillezpositionneretalonneur, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirmation")
            ' Any answer other than Yes ends the run with the head left at the start position.
            If MsgBoxResult.Yes.Equals(rep) = False Then Return

            ' The stop button is enabled only for the measuring phase, and the Finally block
            ' disables it again.
            B_ArreterEtalonner.Enabled = True

            ' Each row is one measured point: column 0 is the position, column 1 the error without
            ' calibration and column 2 the error with calibration, as the fill methods read them.
            Dim curves As Double(,) = etalonnageService.Etalonnage(LaserHeadAssocie, nbPoints, progressDelegate)


            ' Save becomes available only after a completed calibration; the cancel handler treats
            ' an enabled Save as unsaved work.
            B_Sauvegarder.Enabled = True

            ' This call comes first because it sets the Y scale outright, while the next two fills
            ' can only widen it.
            FillGraphWithoutCalibration(curves)
            FillGraphError(curves)
            FillGraphInterpolation(etalonnageService.GetInterpolationCurve(LaserHeadAssocie))

            Me.Refresh()

        Catch iEx As InterruptedException
            log.ErrorFormat("B_Etalonner_Click: {0}", iEx.Message)
            MsgBox(My.Resources.Messages.Alert_Etalonnageinterrompu)
        Catch ex As Exception
            log.ErrorFormat("B_Etalonner_Click: {0}", ex.Message)
            MsgBox(ex.Message)
        Finally
            TeardownAction()
            B_ArreterEtalonner.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Follows the calibration sequence but calls ValidationEtalonnage and plots only the corrected
    ''' error. It never enables Save, and SetupAction has already disabled it.
    ''' </summary>
    Private Sub B_Validation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Validation.Click

        Dim progressDelegate As ProcessProgressDelegate = AddressOf AvancementEtalonner
        Dim nbPoints As Integer

        Try
            nbPoints = CInt(TB_NB_Points.Text)
        Catch ex As Exception
            log.ErrorFormat("B_Validation_Click: {0}", ex.Message)
            MsgBox(My.Resources.Messages.Alert_Veuillezentrerunnombredepointsentier)
            Return
        End Try

        Try

            SetupAction()

            If Not etalonnageService.GotoAxisCalStartPos(LaserHeadAssocie, progressDelegate) Then
                Return
            End If
            Dim rep As MsgBoxResult = MsgBox(My.Resources.Messages.Alert_veuillezpositionneretalonneur, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirmation")
            If MsgBoxResult.Yes.Equals(rep) = False Then Return

            B_ArreterEtalonner.Enabled = True

            Dim curves As Double(,) = etalonnageService.ValidationEtalonnage(LaserHeadAssocie, nbPoints, progressDelegate)

            ' The Y scale is not reset first, so it keeps the range of the previous run and only
            ' widens from there.
            FillGraphError(curves)

            Me.Refresh()

        Catch iEx As InterruptedException
            log.ErrorFormat("B_Validation_Click: {0}", iEx.Message)
            MsgBox(My.Resources.Messages.Alert_Etalonnageinterrompu)
        Catch ex As Exception
            log.ErrorFormat("B_Validation_Click: {0}", ex.Message)
            MsgBox(ex.Message)
        Finally
            TeardownAction()
            B_ArreterEtalonner.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Only sets the flag; the run stops when the service next calls AvancementEtalonner, which can
    ''' happen because that callback pumps UI messages.
    ''' </summary>
    Private Sub B_ArreterEtalonner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_ArreterEtalonner.Click

        stopping = True

    End Sub

    Private Sub B_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Annuler.Click

        Dim ok As Boolean = True
        ' Warns only when Save is enabled, which means after a calibration or a reset that has not
        ' been saved.
        If B_Sauvegarder.Enabled Then

            Dim rep As MsgBoxResult = MsgBox(My.Resources.Messages.Alert_Attentionvousnavezpassauvegardelacalibrationquitter, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirmation")
            ok = MsgBoxResult.Yes.Equals(rep)
        End If

        If ok Then

            ' Called before surveillance stops, whenever the operator leaves through this button.
            HitSystem.Instance.ChargementEtalonnage()

            Me.Cursor = Cursors.WaitCursor

            ' Surveillance is paused around the laser colour reset and the parking of the
            ' calibration device, then resumed before the form closes.
            Form01_appli.SurveillanceStop()
            HitSystem.Instance.SwitchAllLaserToInitialColor()
            etalonnageService.ParkCalibrationDevice()
            Form01_appli.SurveillanceStart()

            Me.Cursor = Cursors.Default
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' On success it records the linearization, resets the lasers, parks the device and closes. On
    ''' an exception it leaves the form open for another try, and the Finally block restarts
    ''' surveillance in both cases.
    ''' </summary>
    Private Sub B_Sauvegarder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Sauvegarder.Click

        Me.Cursor = Cursors.WaitCursor

        Form01_appli.SurveillanceStop()

        Try

            LaserHeadAssocie.AxisLinearization.Record()

            MsgBox(My.Resources.Messages.Confirm_etalonnageabieneteenregistre)

            HitSystem.Instance.SwitchAllLaserToInitialColor()
            etalonnageService.ParkCalibrationDevice()

            Me.Close()

        Catch ex As Exception
            log.ErrorFormat("B_Sauvegarder_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            Form01_appli.SurveillanceStart()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Progress callback passed to the service; consigne is not used here. With min 0, max 20 and
    ''' value 5, the bar shows 5 and the label reads "5 / 20". Returning False asks the service to
    ''' stop.
    ''' </summary>
    Private Function AvancementEtalonner(ByVal processMin As Double, ByVal processMax As Double, _
                                         ByVal processValue As Double, ByVal consigne As Double) As Boolean

        ' Doubles are rounded by CInt, and the ProgressBar throws if Value falls outside Minimum
        ' to Maximum.
        PB_Etalonner.Minimum = CInt(processMin)
        PB_Etalonner.Maximum = CInt(processMax)
        PB_Etalonner.Value = CInt(processValue)

        L_CurrentPoint.Text = String.Format("{0} / {1}", (processValue - processMin), (processMax - processMin))

        ' The service runs on the UI thread, so this pumping is what lets a click on the stop
        ' button run during a measurement.
        Application.DoEvents()

        Return Not stopping

    End Function

    ''' <summary>
    ''' Stops surveillance, clears the measured curves and locks every action button before hardware
    ''' moves. It resets stopping so that an earlier stop press cannot cancel the new run.
    ''' </summary>
    Public Sub SetupAction()
        Me.Cursor = Cursors.WaitCursor

        Form01_appli.SurveillanceStop()

        GraphClear()
        Me.Refresh()

        B_Validation.Enabled = False
        B_Reset.Enabled = False
        B_Etalonner.Enabled = False
        B_Sauvegarder.Enabled = False
        B_Annuler.Enabled = False
        stopping = False
    End Sub

    ''' <summary>
    ''' Re-enables all buttons except Save, which keeps whatever state the run left.
    ''' </summary>
    Public Sub TeardownAction()

        stopping = False

        B_Validation.Enabled = True
        B_Reset.Enabled = True
        B_Etalonner.Enabled = True
        B_Annuler.Enabled = True

        Form01_appli.SurveillanceStart()

        Me.Cursor = Cursors.Default
    End Sub

#Region " Init "

    ''' <summary>
    ''' _laserHeadSelected must already be set, because the title and GraphInit read it. GraphInit
    ''' has to run before FillGraphInterpolation, since it creates the list that the fill uses.
    ''' </summary>
    Private Sub IHM_AjouterEtalonnage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = My.Resources.Messages.WinTitleAutoAxisCalib & " " & _laserHeadSelected.TypeTete
        B_Sauvegarder.Enabled = False
        GraphInit()
        FillGraphInterpolation(etalonnageService.GetInterpolationCurve(LaserHeadAssocie))

    End Sub

    ''' <summary>
    ''' The X range follows the head's metric limits, and the Y range starts at -2 to 2 mm until a
    ''' fill widens it.
    ''' </summary>
    Private Sub GraphInit()

        Dim graphePane As GraphPane = graph.GraphPane

        ' on affiche pas le titre
        graphePane.IsFontsScaled = False
        graphePane.Title.IsVisible = False
        graphePane.Border.IsVisible = False

        ' On affiche la légende
        graphePane.Legend.IsVisible = True

        ' on affiche les axes
        graphePane.XAxis.IsVisible = True
        ' Pas de ' des steps exprimés sur le const Scale.Step
        graphePane.XAxis.Scale.MajorStep = 50
        graphePane.XAxis.Scale.MinorStep = 10
        ' Réglage MIN/MAX
        graphePane.XAxis.Scale.Min = _laserHeadSelected.XMinMetric
        graphePane.XAxis.Scale.Max = _laserHeadSelected.XMaxMetric
        ' Réglage Font Scale size
        graphePane.XAxis.Scale.FontSpec.Size = 10
        ' Rendre visible les labels
        graphePane.XAxis.Scale.IsVisible = True
        graphePane.XAxis.MajorTic.IsOutside = True
        ' Label de l'axe avec Size
        graphePane.XAxis.Title.Text = "Position (mm)"
        graphePane.XAxis.Title.FontSpec.Size = 10

        ' Pas de ' des steps exprimés sur le const Scale.Step
        graphePane.YAxis.Scale.MajorStep = 1
        graphePane.YAxis.Scale.MinorStep = 0.1
        ' Set Font Size
        graphePane.YAxis.Scale.FontSpec.Size = 10
        ' Régler l'échelle
        graphePane.YAxis.Scale.Min = -2
        graphePane.YAxis.Scale.Max = 2
        graphePane.YAxis.Scale.Align = AlignP.Center
        ' Régler la longueur des tirets
        graphePane.YAxis.MinorTic.IsOpposite = False
        graphePane.YAxis.MinorTic.IsInside = False
        graphePane.YAxis.MinorTic.IsOutside = False
        graphePane.YAxis.MajorTic.IsOpposite = False
        graphePane.YAxis.MajorTic.IsInside = True
        graphePane.YAxis.MajorTic.IsOutside = False
        ' Dessiner des lignes horizontales
        graphePane.YAxis.MajorGrid.IsVisible = True
        ' Label de l'axe avec Size
        graphePane.YAxis.Title.IsVisible = True
        graphePane.YAxis.Title.Text = "Error (mm)"
        graphePane.YAxis.Title.FontSpec.Size = 10
        graphePane.YAxis.Color = Color.Red
        graphePane.YAxis.IsAxisSegmentVisible = False
        graphePane.YAxis.IsVisible = True

        ' Fresh lists plus CurveList.Clear keep curves from duplicating if this runs again; the
        ' order of the AddCurve calls sets the legend order.
        graphWithoutCalibration = New PointPairList()
        graphWithCalibration = New PointPairList()
        graphInterpolation = New PointPairList()

        graphePane.CurveList.Clear()

        Dim myCurveWithoutCalibration As LineItem = graphePane.AddCurve(My.Resources.Messages.Etalonnage_WithoutAxisCalibration, Me.graphWithoutCalibration, Color.Red, SymbolType.Circle)
        myCurveWithoutCalibration.Line.Width = 2.0F
        myCurveWithoutCalibration.Symbol.Size = 3
        myCurveWithoutCalibration.Symbol.Fill = New Fill(myCurveWithoutCalibration.Color)
        myCurveWithoutCalibration.IsY2Axis = False
        Dim myCurveInterpolation As LineItem = graphePane.AddCurve(My.Resources.Messages.Etalonnage_Interpolation, Me.graphInterpolation, Color.Green, SymbolType.Circle)
        myCurveInterpolation.Line.Width = 2.0F
        myCurveInterpolation.IsY2Axis = False
        myCurveInterpolation.Symbol.IsVisible = False
        Dim myCurveWithCalibration As LineItem = graphePane.AddCurve(My.Resources.Messages.Etalonnage_WithAxisCalibration, Me.graphWithCalibration, Color.Blue, SymbolType.Circle)
        myCurveWithCalibration.Line.Width = 2.0F
        myCurveWithCalibration.Symbol.Size = 3
        myCurveWithCalibration.Symbol.Fill = New Fill(myCurveWithCalibration.Color)
        myCurveWithCalibration.IsY2Axis = False

        graph.AxisChange()

    End Sub

    ''' <summary>
    ''' Clears both measured curves but leaves the interpolation curve and the current Y scale
    ''' unchanged.
    ''' </summary>
    Private Sub GraphClear()

        graphWithoutCalibration.Clear()
        graphWithCalibration.Clear()
        graph.AxisChange()
        graph.Refresh()

    End Sub

    ''' <summary>
    ''' The limits start at -2 and 2, so the axis is never narrower than the default, and the 1.1
    ''' factor always pushes outward. For errors from -0.5 to 3, the scale becomes -2.2 to 3.3,
    ''' replacing the previous scale outright.
    ''' </summary>
    Private Sub FillGraphWithoutCalibration(ByVal curves As Double(,))

        Dim yMin As Double = -2
        Dim yMax As Double = 2

        graphWithoutCalibration.Clear()

        For i = 0 To curves.GetLength(0) - 1

            Me.graphWithoutCalibration.Add(curves(i, 0), curves(i, 1))

            If curves(i, 1) < yMin Then yMin = curves(i, 1)
            If curves(i, 1) > yMax Then yMax = curves(i, 1)

        Next

        Dim graphePane As GraphPane = graph.GraphPane
        graphePane.YAxis.Scale.Min = yMin * 1.1
        graphePane.YAxis.Scale.Max = yMax * 1.1

        graph.AxisChange()

    End Sub

    ''' <summary>
    ''' The limits start at 9999 and -9999, so the first point sets both. With an empty array, the
    ''' text boxes show those values, and the Math.Min and Math.Max calls leave the scale unchanged.
    ''' </summary>
    Private Sub FillGraphError(ByVal curves As Double(,))

        Dim yMin As Double = 9999
        Dim yMax As Double = -9999

        graphWithCalibration.Clear()

        For i = 0 To curves.GetLength(0) - 1

            Me.graphWithCalibration.Add(curves(i, 0), curves(i, 2))

            If curves(i, 2) < yMin Then yMin = curves(i, 2)
            If curves(i, 2) > yMax Then yMax = curves(i, 2)

        Next

        ' N2 gives two decimals in the current culture, so -0.0345 shows as -0.03.
        TB_MinError.Text = yMin.ToString("N2")
        TB_MaxError.Text = yMax.ToString("N2")

        Dim graphePane As GraphPane = graph.GraphPane
        ' The curve is on YAxis; only widening keeps the uncorrected curve drawn before it whole.
        graphePane.YAxis.Scale.Min = Math.Min(graphePane.YAxis.Scale.Min, yMin * 1.1)
        graphePane.YAxis.Scale.Max = Math.Max(graphePane.YAxis.Scale.Max, yMax * 1.1)

        graph.AxisChange()

    End Sub

    ''' <summary>
    ''' Plots column 1 as the interpolation curve, using the same -2 to 2 starting limits as the
    ''' uncorrected curve, but it only widens the existing scale.
    ''' </summary>
    Private Sub FillGraphInterpolation(ByVal curves As Double(,))

        Dim yMin As Double = -2
        Dim yMax As Double = 2

        graphInterpolation.Clear()

        For i = 0 To curves.GetLength(0) - 1

            Me.graphInterpolation.Add(curves(i, 0), curves(i, 1))

            If curves(i, 1) < yMin Then yMin = curves(i, 1)
            If curves(i, 1) > yMax Then yMax = curves(i, 1)

        Next

        Dim graphePane As GraphPane = graph.GraphPane
        graphePane.YAxis.Scale.Min = Math.Min(graphePane.YAxis.Scale.Min, yMin * 1.1)
        graphePane.YAxis.Scale.Max = Math.Max(graphePane.YAxis.Scale.Max, yMax * 1.1)

        graph.AxisChange()

    End Sub

    ''' <summary>
    ''' Cancels the close unless the flag is set, so the title bar's close button has no effect.
    ''' </summary>
    Private Sub IHM_AjouterEtalonnage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not closeForm Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the base Close. MyBase.Close raises FormClosing while the flag is still True, and the
    ''' flag is cleared afterwards for the next close request.
    ''' </summary>
    Public Overloads Sub Close()
        closeForm = True
        MyBase.Close()
        closeForm = False
    End Sub

#End Region

#Region " Reset et calibration "

    ''' <summary>
    ''' Resets the linearization and redraws its interpolation curve. It then enables Save, so the
    ''' operator must either save the reset or confirm leaving without saving.
    ''' </summary>
    Private Sub B_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Reset.Click
        Me.LaserHeadAssocie.AxisLinearization.Reset()
        GraphClear()
        FillGraphInterpolation(etalonnageService.GetInterpolationCurve(LaserHeadAssocie))
        B_Sauvegarder.Enabled = True
        Me.Refresh()
    End Sub

#End Region

End Class
