Imports System.Globalization
Imports LanbeLio.My.Resources
Imports WelviMex.BObjects
Imports WelviMex.Hardware
Imports WelviMex.Services

''' <summary>
''' The axis linearisation screens, driven as the operator does. The rig is the rail at address 1
''' with the sensor at 16; the automatic run calibrates head 5 against it.
''' </summary>
<Collection("started program")>
Public Class EtalonnageTests

    ''' <summary>
    ''' Deletes the head's AxisCalib file and anything whose name starts with it, plus every CSV
    ''' added under log since the test began. It then reloads calibrations from disk and sends the
    ''' heads back to 0,0,0, so the in-memory fit and the position match a fresh start.
    ''' </summary>
    Private Shared Sub CleanUp(head As ILaserHead, csvBefore As String())
        For Each file In IO.Directory.GetFiles("Config", $"AxisCalib_{head.RailAdr}.cfg*").Concat(IO.Directory.GetFiles("log", "*.csv").Except(csvBefore))
            IO.File.Delete(file)
        Next
        HitSystem.Instance.ChargementEtalonnage()
        ServiceFactory.Instance.GetDeplacementService().Deplacement(New Position(0, 0, 0))
    End Sub

    <Fact>
    Public Sub ManualScreenRefusesTwoPointsThenMeasuresFiveAndSavesTheFitAndItsLog()
        Dim head = HitSystem.Instance.TetesMap(1)
        ' CreateDirectory returns the folder even when it already exists; the full names of the
        ' CSVs already there are the baseline for finding the new log.
        Dim csvBefore = IO.Directory.CreateDirectory("log").GetFiles("*.csv").Select(Function(f) f.FullName).ToArray()
        Try
            ' With answerYes, every question the screen asks is answered yes; Texts keeps the
            ' messages in the order they were shown.
            Using answers As New DialogCloser(answerYes:=True)
                Dim screen As New IHM_EtalonnageManuel() With {.LaserHeadAssocie = head}
                screen.Show()
                ' Two points are too few: the start is refused with that alert and no point index
                ' is shown.
                screen.TB_nbrePoint.Text = "2"
                screen.Btn_start.PerformClick()
                Assert.Equal({Messages.Alert_EtalonnageNombreDePoint}, answers.Texts)
                Assert.Equal("", screen.TB_positionIndex.Text)

                screen.TB_nbrePoint.Text = "5"
                screen.Btn_start.PerformClick()
                ' For each of the five points, the head must stand within 0.05 of the target
                ' shown. The measurement typed is 1.01 × target + 0.5, so the fit should find that
                ' line. Next is clicked for every point but the last.
                For i = 0 To 4
                    Assert.Equal(i.ToString(), screen.TB_positionIndex.Text)
                    Dim consigne = Double.Parse(screen.TB_positionAxe.Text, CultureInfo.InvariantCulture)
                    Assert.InRange(head.readXMetric(), consigne - 0.05, consigne + 0.05)
                    ' Odd points are typed with a decimal comma, as in a French locale.
                    screen.TB_positionMesure.Text = (1.01 * consigne + 0.5).ToString(CultureInfo.GetCultureInfo(If(i Mod 2 = 0, "", "fr-FR")))
                    If i < 4 Then screen.Btn_next.PerformClick()
                Next
                ' Next is disabled once the last point is reached.
                Assert.False(screen.Btn_next.Enabled)
                screen.Btn_end.PerformClick()
                Assert.Equal(5, screen.graph.GraphPane.CurveList(0).Points.Count)
                ' The fit must follow the typed line: at 100 it gives 1.01 × 100 + 0.5 = 101.5, to
                ' three decimals.
                Assert.Equal(1.01 * 100 + 0.5, head.AxisLinearization.DirectLinearization(100), 3)

                screen.Btn_Sauvegarder.PerformClick()
                Assert.Equal(Messages.Confirm_etalonnageabieneteenregistre, answers.Texts.Last())
                Assert.True(screen.IsDisposed)
            End Using
            ' The saved file is one ';'-separated line starting with "Coeffs"; its third field
            ' holds the slope, 1.01.
            Dim coeffs = IO.File.ReadAllText(IO.Path.Combine("Config", "AxisCalib_1.cfg")).Split(";"c)
            Assert.Equal("Coeffs", coeffs(0))
            Assert.Equal(1.01, Double.Parse(coeffs(2), CultureInfo.InvariantCulture), 3)
            Dim csv = IO.Directory.GetFiles("log", $"Etalonnage-{head.TypeTete}-*.csv").Except(csvBefore).Single()
            ' The log has one row per point; the point at 347 was typed as 1.01 × 347 + 0.5 =
            ' 350.97.
            Assert.Contains("347.00;350.97;", IO.File.ReadAllLines(csv))
        Finally
            CleanUp(head, csvBefore)
        End Try
    End Sub

    <Fact>
    Public Sub AutomaticScreenStopsARunValidatesRunsToTheEndSavesAndCancelGoesBackToTheSavedFit()
        Dim head = HitSystem.Instance.TetesMap(5)
        Dim csvBefore = IO.Directory.CreateDirectory("log").GetFiles("*.csv").Select(Function(f) f.FullName).ToArray()
        Try
            Using answers As New DialogCloser(answerYes:=True)
                Dim screen As New IHM_AjouterEtalonnage() With {.LaserHeadAssocie = head}
                screen.Show()
                screen.TB_NB_Points.Text = "6"
                ' B_Etalonner blocks for the whole run, so this handler fires from inside it and
                ' stops the run as the label reaches the second of six points.
                Dim stopAtTwo As EventHandler = Sub() If screen.L_CurrentPoint.Text = "2 / 6" Then screen.B_ArreterEtalonner.PerformClick()
                AddHandler screen.L_CurrentPoint.TextChanged, stopAtTwo
                screen.B_Etalonner.PerformClick()
                RemoveHandler screen.L_CurrentPoint.TextChanged, stopAtTwo
                ' An interrupted run shows the positioning prompt and then the interruption alert,
                ' and it leaves Save disabled.
                Assert.Equal({Messages.Alert_veuillezpositionneretalonneur, Messages.Alert_Etalonnageinterrompu}, answers.Texts)
                Assert.False(screen.B_Sauvegarder.Enabled)

                ' Validation plots the six planned points on the third curve.
                screen.B_Validation.PerformClick()
                Assert.Equal(6, screen.graph.GraphPane.CurveList(2).Points.Count)

                ' The simulated sensor's readings always say aligned, so the rig reads the head's own
                ' steps: the run ends with errors within a few hundredths of a millimetre.
                screen.B_Etalonner.PerformClick()
                Assert.Equal(Messages.Alert_veuillezpositionneretalonneur, answers.Texts.Last())
                Assert.Equal("6 / 6", screen.L_CurrentPoint.Text)
                Assert.Equal(6, screen.graph.GraphPane.CurveList(0).Points.Count)
                ' The errors are shown in the current culture, so they are parsed with it.
                Assert.InRange(Double.Parse(screen.TB_MinError.Text, CultureInfo.CurrentCulture), -0.05, 0.05)
                Assert.InRange(Double.Parse(screen.TB_MaxError.Text, CultureInfo.CurrentCulture), -0.05, 0.05)
                ' The fitted value at 200 is kept to check that Cancel on a later screen goes back
                ' to this saved fit.
                Dim fitted = head.AxisLinearization.DirectLinearization(200)
                screen.B_Sauvegarder.PerformClick()
                Assert.True(screen.IsDisposed)
                Assert.True(IO.File.Exists(IO.Path.Combine("Config", "AxisCalib_5.cfg")))

                Dim again As New IHM_AjouterEtalonnage() With {.LaserHeadAssocie = head}
                again.Show()
                ' Reset puts the head on the identity fit, where 200 maps to 200.
                again.B_Reset.PerformClick()
                Assert.Equal(200.0, head.AxisLinearization.DirectLinearization(200))
                ' Cancel after a reset warns that nothing was saved. Once that is answered yes,
                ' the head goes back to the fit saved above (checked to 9 decimals) and the screen
                ' closes.
                again.B_Annuler.PerformClick()
                Assert.Equal(Messages.Alert_Attentionvousnavezpassauvegardelacalibrationquitter, answers.Texts.Last())
                Assert.Equal(fitted, head.AxisLinearization.DirectLinearization(200), 9)
                Assert.True(again.IsDisposed)
            End Using
        Finally
            CleanUp(head, csvBefore)
        End Try
    End Sub
End Class
