Imports System.Drawing
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Services

<Collection("started program")>
Public Class MovingHeadsTests
    ''' <summary>
    ''' All position reads and limits come from the shared movement service.
    ''' </summary>
    Private ReadOnly service As IDeplacementService = ServiceFactory.Instance.GetDeplacementService()

    ''' <summary>
    ''' Returns the one movement archive file for today whose name ends in "_" + day-month-year +
    ''' the extension; Single fails if there is none or several.
    ''' </summary>
    Private Shared Function DayFile(extension As String) As String
        Dim dir = ServiceFactory.Instance.CreateArchivageService().GetCQRep(ArchiveType.Deplacement)
        Return IO.Directory.GetFiles(dir, "*_" & Date.Now.ToString("dd-MM-yyyy") & extension).Single()
    End Function

    ''' <summary>
    ''' Keeps fields 3 to 5 of each log line as "x;y;z". For example, "a;b;25.5;-12;40.5;c" gives
    ''' "25.5;-12;40.5".
    ''' </summary>
    Private Shared Function LogTargets() As List(Of String)
        Return IO.File.ReadAllLines(DayFile(".csv")).Select(Function(l) String.Join(";", l.Split(";"c).Skip(2).Take(3))).ToList()
    End Function

    ''' <summary>
    ''' Formats values as the log writes them, with the configured coordinate format and ';' between
    ''' them.
    ''' </summary>
    Private Shared Function Format(ParamArray values As Double()) As String
        Return String.Join(";", values.Select(Function(v) v.ToString(GlobalConfiguration.Instance.CoordinatesFormat)))
    End Function

    ''' <summary>
    ''' Positions are only checked within ±0.2 of the target.
    ''' </summary>
    Private Sub AssertNear(expected As Double, axe As AxeEnum)
        Assert.InRange(service.getCurrentPosition(axe), expected - 0.2, expected + 0.2)
    End Sub

    Private Shared Sub SignOut(main As Form01_appli)
        main.CloseSessionToolStripMenuItem.PerformClick()
        LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
    End Sub

    <Fact>
    Public Sub ManualScreenMovesInsideTheLimitsRefusesOutsideResetsAndQuitWritesTheReport()
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        Try
            main.ManuToolStripMenuItem.PerformClick()
            Dim uc = main.PanelBase.Controls.OfType(Of UserControlAutoDeplacementPosition)().Single()
            ' The limit labels show the service's limits, and X starts at zero.
            Assert.Equal(service.getMinPosition(AxeEnum.X).ToString(), uc.Lbl_XMin.Text)
            Assert.Equal(service.getMaxPosition(AxeEnum.Z).ToString(), uc.Lbl_ZMax.Text)
            Assert.Equal(0.0.ToString(GlobalConfiguration.Instance.CoordinatesFormat), uc.Lbl_XCur.Text)

            uc.ConsigneX.Text = "25.5"
            uc.ConsigneY.Text = "-12"
            ' Z is typed with a decimal comma and X with a point; both must be read, so the log
            ' holds 25.5, -12 and 40.5.
            uc.ConsigneZ.Text = "40,5"
            uc.B_DemarrerManuel.PerformClick()
            Assert.Equal(Format(25.5, -12, 40.5), LogTargets().Last())
            Assert.Equal(25.5.ToString(GlobalConfiguration.Instance.CoordinatesFormat), uc.Lbl_XCur.Text)
            AssertNear(-12, AxeEnum.Y)
            ' A done move clears the typed targets.
            Assert.Equal("", uc.ConsigneX.Text)

            ' One past the X limit turns both the field and the limit label red. The click then
            ' neither logs a target nor moves X.
            uc.ConsigneX.Text = (service.getMaxPosition(AxeEnum.X) + 1).ToString()
            Assert.Equal(Color.Red, uc.ConsigneX.ForeColor)
            Assert.Equal(Color.Red, uc.Lbl_XMax.ForeColor)
            Dim count = LogTargets().Count
            uc.B_DemarrerManuel.PerformClick()
            Assert.Equal(count, LogTargets().Count)
            AssertNear(25.5, AxeEnum.X)

            uc.ButtonReset.PerformClick()
            AssertNear(0, AxeEnum.X)
            AssertNear(0, AxeEnum.Z)

            ' Quit is clicked again while the heads go home: the second click does nothing.
            uc.ConsigneX.Text = "100"
            uc.B_DemarrerManuel.PerformClick()
            ' A second Quit is clicked 10 ms into the homing; the worker loop waits for the first
            ' one to finish, and no dialog may appear.
            Dim again As New Timer With {.Interval = 10}
            AddHandler again.Tick, Sub()
                                       again.Stop()
                                       uc.Quitter.PerformClick()
                                   End Sub
            ' The start time is set one second back, so a report written within the same second
            ' still counts as newer.
            Dim started = Date.Now.AddSeconds(-1)
            Using closer As New DialogCloser()
                again.Start()
                uc.Quitter.PerformClick()
                While uc.BackgroundWorker1.IsBusy
                    Application.DoEvents()
                    Threading.Thread.Sleep(50)
                End While
                Assert.Equal(0, closer.Shown)
            End Using
            again.Dispose()
            Assert.Empty(main.PanelBase.Controls.OfType(Of UserControlAutoDeplacementPosition)())
            Assert.True(IO.File.GetLastWriteTime(DayFile(".pdf")) >= started)
            ' Leaving sends the heads home, so the last logged target is 0,0,0.
            Assert.Equal(Format(0, 0, 0), LogTargets().Last())
        Finally
            SignOut(main)
        End Try
    End Sub

    <Fact>
    Public Sub ManualScreenDrawsTheArrowOfEachNegatedAxisReversed()
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        ' "yXz" swaps the first two axes; it is set back to "XYZ" in Finally.
        HitSystem.Instance.CoordinateSystem = "yXz"
        Try
            main.ManuToolStripMenuItem.PerformClick()
            Dim uc = main.PanelBase.Controls.OfType(Of UserControlAutoDeplacementPosition)().Single()
            Dim size = uc.PictureBox1.ClientSize
            ' The private paint handler is called by reflection to draw into a white bitmap, so
            ' the test can read pixels.
            Using picture As New Bitmap(size.Width, size.Height), g = Graphics.FromImage(picture)
                g.Clear(Color.White)
                GetType(UserControlAutoDeplacementPosition).GetMethod("PictureBox1_Paint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(uc, {uc.PictureBox1, New PaintEventArgs(g, New Rectangle(Point.Empty, size))})
                ' In yXz, Y takes the first arrow reversed (to the lower left), X the second as it is (to the upper left).
                Dim ox = size.Width \ 2, oy = size.Height * 4 \ 10
                Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(ox - 30, oy + 12).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(ox - 28, oy - 16).ToArgb())
            End Using
        Finally
            HitSystem.Instance.CoordinateSystem = "XYZ"
            SignOut(main)
        End Try
    End Sub

    <Fact>
    Public Sub PositionTestStepsTheCheckedAxesUntilStopThenQuitGoesToCalibration()
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        Dim stopper As New Timer With {.Interval = 50}
        Try
            main.PositionTestToolStripMenuItem1.PerformClick()
            Dim uc = main.PanelBase.Controls.OfType(Of UserControlTestPositionsContainer)().Single()
            uc.Ck_x.Checked = True
            uc.Ck_y.Checked = True
            ' Y is unchecked and checked again to show that the active-head list follows each
            ' change; blank lines are ignored and the order is not.
            uc.Ck_y.Checked = False
            uc.Ck_y.Checked = True
            Dim heads = HitSystem.Instance.TetesX.Select(Function(h) h.TypeTete & " (X) ").Concat(
                        HitSystem.Instance.TetesY.Select(Function(h) h.TypeTete & " (Y) "))
            Assert.Equal(heads.OrderBy(Function(s) s), uc.TB_teteactives.Lines.Where(Function(l) l <> "").OrderBy(Function(s) s))

            ' The 2-second button sets the time each step is held.
            uc.UcTimer.Bt_2.PerformClick()
            Dim before = LogTargets().Count
            ' Stop is clicked while the heads move from the 10 mm step to the next one.
            AddHandler stopper.Tick, Sub()
                                         If uc.lb_consigne.Text = "10 mm" AndAlso uc.L_StatusValue.Text = LanbeLio.My.Resources.Messages.Info_Moving Then
                                             stopper.Stop()
                                             uc.B_stop.PerformClick()
                                         End If
                                     End Sub
            stopper.Start()
            uc.B_start.PerformClick()

            ' Only targets logged by this run are taken: it starts at 0,0,0, then goes to 10,10,0,
            ' and ends back at 0,0,0 after the stop.
            Dim targets = LogTargets().Skip(before).ToList()
            Assert.Equal(Format(0, 0, 0), targets.First())
            Assert.Equal(Format(10, 10, 0), targets(1))
            Assert.Equal(Format(0, 0, 0), targets.Last())
            AssertNear(0, AxeEnum.X)
            ' A stopped run resets the progress bar, the target label and the buttons.
            Assert.Equal(0, uc.TB_progress.Value)
            Assert.Equal("0 mm", uc.lb_consigne.Text)
            Assert.True(uc.B_start.Enabled)
            Assert.False(uc.B_stop.Enabled)

            uc.B_Quitter.PerformClick()
            Assert.Empty(main.PanelBase.Controls.OfType(Of UserControlTestPositionsContainer)())
        Finally
            stopper.Dispose()
            SignOut(main)
        End Try
    End Sub

    <Fact>
    Public Sub TimerButtonsReportTheirSeconds()
        Using timer As New UserControlTimer()
            Dim reported As New List(Of Integer)
            ' Each button raises SetTimerValue with its seconds; the list keeps them in click
            ' order.
            AddHandler timer.SetTimerValue, AddressOf reported.Add
            For Each button In {timer.Bt_2, timer.Bt_5, timer.Bt_10, timer.Bt_15, timer.Bt_20, timer.B_25, timer.B_30}
                button.PerformClick()
            Next
            Assert.Equal({2, 5, 10, 15, 20, 25, 30}, reported)
        End Using
    End Sub

    <Fact>
    Public Sub ReportMenusOpenTheFileDialogInTheirArchiveFolderAndHandTheChosenReportToTheOpener()
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        ' The closer is not in a Using because the timer below replaces it; Finally disposes
        ' whichever one is current.
        Dim closer As New DialogCloser()
        Try
            Dim archives = ServiceFactory.Instance.CreateArchivageService()
            ' Each report menu clears any chosen file name and opens the dialog in its archive's
            ' QA folder. The closer closes each dialog and records its title.
            main.OpenQAReportDialog.FileName = IO.Path.GetFullPath(IO.Path.Combine(archives.GetCQRep(ArchiveType.Deplacement), "chosen.pdf"))
            main.CalibrationReportsToolStripMenuItem.PerformClick()
            Assert.Equal(archives.GetQADirectory(ArchiveType.Calibration), main.OpenQAReportDialog.InitialDirectory)
            Assert.Equal("", main.OpenQAReportDialog.FileName)
            main.MvtReportsToolStripMenuItem.PerformClick()
            Assert.Equal(archives.GetQADirectory(ArchiveType.Deplacement), main.OpenQAReportDialog.InitialDirectory)
            Assert.Equal({"Open calibration Report", "Open movement Report"}, closer.Titles)

            ' A report chosen in the dialog goes to the desktop's opener: a script first on PATH records its argument.
            Dim report = IO.Path.GetFullPath(IO.Path.Combine(archives.GetCQRep(ArchiveType.Deplacement), "chosen report.pdf"))
            IO.File.WriteAllText(report, "")
            Dim opener = IO.Path.GetFullPath("opener")
            Dim opened = IO.Path.Combine(opener, "opened")
            IO.File.Delete(opened)
            ' The opener folder is put before the rest of PATH, with ':' between entries, so its
            ' script is found first.
            Environment.SetEnvironmentVariable("PATH", opener & ":" & Environment.GetEnvironmentVariable("PATH"))
            ' This closer is disposed so the next dialog stays open for the chooser to fill in.
            closer.Dispose()
            Dim chooser As New Timer With {.Interval = 50}
            ' Runs once inside the dialog's message loop. It sets up a new closer for later
            ' dialogs, then types the path into the dialog's private name box and clicks its
            ' private Open button, both reached by reflection.
            AddHandler chooser.Tick, Sub()
                                         chooser.Dispose()
                                         closer = New DialogCloser()
                                         Dim dialogField = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main.OpenQAReportDialog)
                                         dialogField("fileNameComboBox").Text = report
                                         dialogField("openSaveButton").PerformClick()
                                     End Sub
            chooser.Start()
            main.MvtReportsToolStripMenuItem.PerformClick()
            Dim waited = Stopwatch.StartNew()
            ' The opener runs outside the test, so the test waits up to 10 seconds for it to write
            ' its file.
            While Not IO.File.Exists(opened) AndAlso waited.Elapsed.TotalSeconds < 10
                Threading.Thread.Sleep(50)
            End While
            Assert.Equal(report, IO.File.ReadAllText(opened).TrimEnd())
        Finally
            closer.Dispose()
            SignOut(main)
        End Try
    End Sub
End Class
