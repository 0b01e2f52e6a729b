Imports System.IO
Imports LanbeLio.My.Resources
Imports MidaTra
Imports WelviMex
Imports WelviMex.Hardware

''' <summary>
''' Colours, re-initialisation, installation, equipment test and monitoring of the heads,
''' driven from the main window as a user does. Any dialog shown meanwhile is closed and counted.
''' </summary>
<Collection("started program")>
Public Class HeadsTests
    ''' <summary>
    ''' A new closer is made for each test by WithMainWindow; tests read its count after
    ''' WithMainWindow returns.
    ''' </summary>
    Private closer As DialogCloser

    ''' <summary>
    ''' Signs in and runs the body on the main window. It always closes the session, disposes the
    ''' login form it returns to and disposes the closer, even when an assertion fails.
    ''' </summary>
    Private Sub WithMainWindow(body As Action(Of Form01_appli))
        closer = New DialogCloser()
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        Try
            body(main)
        Finally
            main.CloseSessionToolStripMenuItem.PerformClick()
            LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
            closer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the side-menu entry whose Tag is this head; Single fails the test if none or several
    ''' match.
    ''' </summary>
    Private Shared Function SideItem(main As Form01_appli, head As ILaserHead) As ToolStripMenuItem
        Return main.MenuEtatTete.Items.Cast(Of ToolStripMenuItem)().Single(Function(i) Object.Equals(i.Tag, head))
    End Function

    ''' <summary>
    ''' Clicks the drop-down entry whose text is exactly the one given.
    ''' </summary>
    Private Shared Sub Click(item As ToolStripMenuItem, text As String)
        item.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = text).PerformClick()
    End Sub

    ''' <summary>
    ''' One-shot delay: the timer disposes itself on its first tick, so the action runs once. It
    ''' only ticks while messages are pumped, such as during a click that blocks and pumps.
    ''' </summary>
    Private Shared Sub After(ms As Integer, action As Action)
        Dim t As New Timer With {.Interval = ms}
        AddHandler t.Tick, Sub()
                               t.Dispose()
                               action()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Copies the head's metrics into a new metrics object and returns its total ping count.
    ''' </summary>
    Private Shared Function Pings(head As ILaserHead) As Long
        Dim metrics As New ZalvariaDeviceMetrics()
        head.FillMetrics(metrics)
        Return metrics.TotalPingCount
    End Function

    <Fact>
    Public Sub SideMenuColoursChangeOneHeadThenAllOnlyOneDiodeFiltersAndTheIconFollows()
        Dim heads = HitSystem.Instance.TetesMap
        ' With setting 71 at "2" before sign-in, head 5's menu must offer green and not red.
        ' Finally puts "0" and red back.
        heads(5).Configure(71, "2")
        Try
            WithMainWindow(
                Sub(main)
                    Dim names = SideItem(main, heads(5)).DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToList()
                    Assert.DoesNotContain(CouleurLaser.ColorNames(CouleurLaser.ROUGE), names)
                    Assert.Contains(CouleurLaser.ColorNames(CouleurLaser.VERT), names)

                    Dim item = SideItem(main, heads(2))
                    ' The icon is kept to check that a colour change gives the entry a new image.
                    Dim icon = item.Image
                    Click(item, CouleurLaser.ColorNames(CouleurLaser.VERT))
                    ' Choosing a colour from one head's menu sets both its current and its initial
                    ' colour.
                    Assert.Equal(CouleurLaser.VERT, heads(2).LaserActif)
                    Assert.Equal(CouleurLaser.VERT, heads(2).LaserActifInitial)
                    Assert.NotSame(icon, item.Image)
                    Click(item, CouleurLaser.ColorNames(CouleurLaser.ETEINT))
                    Assert.Equal(0, heads(2).LaserActif)
                    Click(SideItem(main, heads(5)), CouleurLaser.ColorNames(CouleurLaser.ETEINT))

                    ' Items(0) is the entry for all heads, one more than the heads themselves. Red
                    ' applies to heads 1 to 3, while head 5 ends green with red as its initial
                    ' colour.
                    Click(main.MenuEtatTete.Items(0), CouleurLaser.ColorNames(CouleurLaser.ROUGE))
                    Assert.All({1, 2, 3}, Sub(k) Assert.Equal(CouleurLaser.ROUGE, heads(k).LaserActif))
                    Assert.Equal(CouleurLaser.VERT, heads(5).LaserActif)
                    Assert.Equal(CouleurLaser.ROUGE, heads(5).LaserActifInitial)
                End Sub)
        Finally
            heads(5).Configure(71, "0")
            heads(5).LaserActif = CouleurLaser.ROUGE
        End Try
        Assert.Equal(0, closer.Shown)
    End Sub

    <Fact>
    Public Sub SideMenuReinitialisationRehomesOneHeadThenAllAndTheyEndOnline()
        WithMainWindow(
            Sub(main)
                Dim heads = HitSystem.Instance.TetesMap
                Dim head = heads(3)
                ' Each head's Translation object is captured; a re-initialisation is seen as that
                ' object being replaced.
                Dim steppers = heads.Values.Select(Function(h) h.Translation).ToList()
                Click(SideItem(main, head), MenuItems.MenuItem_ReInitTete)
                Assert.Equal(StatutTeteEnum.Online, head.StatutTete)
                Assert.True(head.DriverReady)
                ' Re-initialising one head replaces only its Translation; head 2 keeps its own.
                Assert.DoesNotContain(head.Translation, steppers)
                Assert.Contains(heads(2).Translation, steppers)

                Click(main.MenuEtatTete.Items(0), MenuItems.MenuItem_ReInitTete)
                Assert.All(heads.Values, Sub(h) Assert.Equal(StatutTeteEnum.Online, h.StatutTete))
                Assert.All(heads.Values, Sub(h) Assert.DoesNotContain(h.Translation, steppers))
                ' After all heads are back online, the warning picture is hidden.
                Assert.False(main.Pict_Warning.Visible)
            End Sub)
        Assert.Equal(0, closer.Shown)
    End Sub

    <Fact>
    Public Sub InstallationGoesToMechanicalZeroSetsColoursAndQuitRestoresTheInitialColour()
        WithMainWindow(
            Sub(main)
                ' The installation screen has one row per online head, and opening it puts every
                ' head at 0,0,0 on the motors.
                Dim heads = HitSystem.Instance.TetesOnline
                main.InstallationToolStripMenuItem.PerformClick()
                Dim screen = main.PanelBase.Controls.OfType(Of UserControlInstallationContainer)().Single()
                Dim rows = screen.ListUserControl
                Assert.Equal(heads.Count, rows.Count)
                Assert.All(heads, Sub(h) Assert.Equal({0R, 0, 0}, {h.XFromMotor, h.TiltFromMotor, h.RotationFromMotor}))

                rows(0).RB_Vert.PerformClick()
                rows(0).CB_modulation.Checked = True
                rows(1).RB_RougeVert.PerformClick()
                rows(2).RB_Eteint.PerformClick()
                ' The expected values are green with modulation, red-green and off: 3, 6 and 0.
                Assert.Equal({3, 6, 0}, rows.Take(3).Select(Function(r) CInt(r.LaserHeadSelect.LaserActif)))

                ' Quit removes the screen and puts each head back on its initial colour and on the
                ' tilt of its current calibration.
                screen.B_Quitter.PerformClick()
                Assert.DoesNotContain(screen, main.PanelBase.Controls.Cast(Of Control)())
                Assert.All(heads, Sub(h) Assert.Equal(h.LaserActifInitial, h.LaserActif))
                Assert.All(heads, Sub(h) Assert.Equal(h.GetCalibrationCourante().Tilt, h.TiltFromMotor))
            End Sub)
        Assert.Equal(0, closer.Shown)
    End Sub

    <Fact>
    Public Sub EquipmentTestRunsOnceThenContinuouslyUntilStoppedWritingItsCsvUnderLog()
        ' The baseline CSVs are listed by full name to find and delete the ones this test writes.
        Dim before = Directory.CreateDirectory("log").GetFiles("HWTest-*.csv").Select(Function(f) f.FullName).ToList()
        WithMainWindow(
            Sub(main)
                main.EquipementTestToolStripMenuItem.PerformClick()
                Dim screen = main.PanelBase.Controls.OfType(Of UserControlAutoTestContainer)().Single()
                Dim buttons = screen.Controls.OfType(Of UserControlAutoTestButtons)().Single()
                Assert.Equal(HitSystem.Instance.TetesOnline.Count, screen.ListUserControl.Count)

                screen.CB_Translation.Checked = False
                screen.CB_Rotation.Checked = True
                ' One rotation-only run shows one message at its end and leaves the rotation bar
                ' at 21.
                buttons.B_DemarrerTest.PerformClick()
                Assert.Equal(1, closer.Shown)
                Assert.Equal(21, buttons.PB_Rotation.Value)
                Assert.All(screen.ListUserControl, Sub(r) Assert.Equal({0, 0}, {r.TrackBarRotation.Value, r.LaserHeadSelect.RotationFromMotor}))
                ' The newest HWTest CSV is taken by write time. Its non-empty lines are a "Phi"
                ' header plus 23 rows, 24 in all.
                Dim csv = Directory.GetFiles("log", "HWTest-*.csv").OrderBy(Function(f) File.GetLastWriteTime(f)).Last()
                Dim lines = File.ReadAllLines(csv).Where(Function(l) l.Length > 0).ToList()
                Assert.Equal("Phi", lines(0))
                Assert.Equal(24, lines.Count)

                ' The continuous test blocks until stopped; the delayed click stops it after 1.5
                ' seconds, and a second message follows.
                After(1500, Sub() buttons.B_ArreterTest.PerformClick())
                buttons.btn_testContinu.PerformClick()
                Assert.Equal(2, closer.Shown)
                Assert.True(buttons.PB_Rail.Value > 0)
                Assert.True(buttons.B_DemarrerTest.Enabled AndAlso screen.B_Quitter.Enabled)
                screen.B_Quitter.PerformClick()
            End Sub)
        ' GetFiles returns paths in the form given, so the folder is made absolute to match the
        ' full names in the baseline.
        For Each f In Directory.GetFiles(Path.GetFullPath("log"), "HWTest-*.csv").Except(before)
            File.Delete(f)
        Next
    End Sub

    <Fact>
    Public Sub MonitoringCountsGrowWhileRunningUntilStopped()
        WithMainWindow(
            Sub(main)
                main.MonitoringToolStripMenuItem.PerformClick()
                Dim screen = main.PanelBase.Controls.OfType(Of UserControlMonitoringContainer)().Single()
                Dim row = screen.ListUserControl(0)
                ' The count shown before starting is the base that must grow.
                Dim count = CLng(row.L_TotalCountValue.Text)

                ' Start blocks until the delayed Stop. The count then shown must equal the head's
                ' own ping total.
                After(1500, Sub() screen.B_Stop.PerformClick())
                screen.B_Start.PerformClick()
                Assert.True(CLng(row.L_TotalCountValue.Text) > count)
                Assert.Equal(Pings(row.LaserHeadSelect), CLng(row.L_TotalCountValue.Text))
                Assert.Equal("0", row.L_TotalErrorsValue.Text)
                Assert.True(screen.B_Start.Enabled)
                screen.B_Quitter.PerformClick()
                Assert.Empty(main.PanelBase.Controls.OfType(Of UserControlMonitoringContainer)())
            End Sub)
        Assert.Equal(0, closer.Shown)
    End Sub

    <Fact>
    Public Sub SurveillanceTimerBringsAHeadBackOnlineWithoutRehomingAny()
        WithMainWindow(
            Sub(main)
                Dim heads = HitSystem.Instance.TetesMap.Values.ToList()
                Dim steppers = heads.Select(Function(h) h.Translation).ToList()
                ' The ping count before the wait; with a 100 ms interval over 1.5 seconds the
                ' surveillance timer must add more than 3.
                Dim pinged = Pings(heads(0))
                ' Taking one head offline must show the warning at once.
                heads(1).StatutTete = StatutTeteEnum.Offline
                Assert.True(main.Pict_Warning.Visible)

                ' The interval is shortened only for this wait and set back to 10000 in Finally;
                ' the loop pumps messages so the timer can tick.
                main.Timer_Surveillance.Interval = 100
                Try
                    Dim until = DateTime.Now.AddSeconds(1.5)
                    While DateTime.Now < until
                        Application.DoEvents()
                    End While
                Finally
                    main.Timer_Surveillance.Interval = 10000
                End Try
                Assert.True(Pings(heads(0)) > pinged + 3)
                Assert.All(heads, Sub(h) Assert.Equal(StatutTeteEnum.Online, h.StatutTete))
                ' The heads come back online with the same Translation objects, so no head was
                ' re-homed.
                Assert.Equal(steppers, heads.Select(Function(h) h.Translation))
                Assert.False(main.Pict_Warning.Visible)
            End Sub)
    End Sub
End Class
