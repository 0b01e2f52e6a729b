Imports System.IO
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Services

''' <summary>
''' xUnit runs the classes of one collection one after another, so these tests never touch the
''' shared HitSystem, services and Config files at the same time.
''' </summary>
<Collection("started program")>
Public Class CalibrationTests

    ''' <summary>
    ''' Puts the control in a 1000x800 form, shows it and pumps messages, so handles exist and load
    ''' handlers have run before the test clicks anything; the caller disposes the form.
    ''' </summary>
    Private Shared Function Host(screen As Control) As Form
        Dim f As New Form With {.ClientSize = New Drawing.Size(1000, 800)}
        f.Controls.Add(screen)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Saving writes timestamped backups next to the file; this removes those matching the pattern,
    ''' so later tests start from the same Config folder.
    ''' </summary>
    Private Shared Sub DeleteBackups(pattern As String)
        For Each bak In Directory.GetFiles("Config", pattern)
            File.Delete(bak)
        Next
    End Sub

    <Fact>
    Public Sub ManualCalibrationMovesEachAxisAsksBeforeLeavingAndSavesFileAndReport()
        ' The tests act as this user, so screens that check the current user behave the same on
        ' every run.
        ServiceFactory.Instance.CreateUtilisateurService().SetCurrentUser("maintuser")
        Dim head = HitSystem.Instance.TetesMap(2)
        ' Saving changes the shared head's calibrations, so both colours are kept here and put
        ' back in Finally.
        Dim red = head.RedCalibration, green = head.GreenCalibration
        Dim saved = File.ReadAllText("Config/LASERSCalibration.cfg")
        Dim screen As New UserControlCalibrationManuelleContainer(New List(Of ILaserHead) From {head})
        ' Reports go to a folder named after the current year; counting its files first lets the
        ' test check that exactly one report is added.
        Dim reports = Path.Combine("ISO-Control", "Calibrations", Date.Now.Year.ToString())
        Dim reportCount = Directory.GetFiles(reports).Length
        Dim closed = False
        AddHandler screen.CloseUserControl, Sub() closed = True
        Dim form = Host(screen)
        Try
            Dim row = screen.ListUserControl.Single()
            ' The three position buttons show each axis's current value; these are the bases for
            ' the expected results after one step.
            Dim x = CInt(row.PosActuelTranslation.Text), tilt = CInt(row.PosActuelTilt.Text), rot = CInt(row.PosActuelRotation.Text)
            ' Each click adds the step typed in Consigne to that axis. Tilt and rotation land
            ' exactly on base + 37, but translation is only checked within ±10: for a base of 100
            ' anything from 127 to 147 passes.
            screen.Consigne.Text = "37"
            row.PosActuelTranslation.PerformClick()
            row.PosActuelTilt.PerformClick()
            row.PosActuelRotation.PerformClick()
            Assert.InRange(CInt(row.PosActuelTranslation.Text), x + 27, x + 47)
            Assert.Equal(tilt + 37, CInt(row.PosActuelTilt.Text))
            Assert.Equal(rot + 37, CInt(row.PosActuelRotation.Text))

            ' A step too large for a motor target is refused with a message, and the row stays usable.
            Using closer As New DialogCloser()
                ' The step takes the sign of the current translation, so adding it goes past
                ' Integer.MinValue or Integer.MaxValue whichever way the motor stands; the screen
                ' must refuse with exactly one message.
                screen.Consigne.Text = If(head.XFromMotor < 0, Integer.MinValue, Integer.MaxValue).ToString()
                row.PosActuelTranslation.PerformClick()
                Assert.Equal(1, closer.Shown)
            End Using
            Assert.True(row.PosActuelTilt.Enabled)

            ' Quitter with unsaved changes shows a message and leaves the screen open. Saving
            ' shows a second message. After that, Quitter closes the screen without any further
            ' dialog.
            Using closer As New DialogCloser()
                screen.Quitter.PerformClick()
                Assert.Equal(1, closer.Shown)
                Assert.False(closed)
                screen.SaveCalibration.PerformClick()
                Assert.Equal(2, closer.Shown)
                screen.Quitter.PerformClick()
                Assert.Equal(2, closer.Shown)
                Assert.True(closed)
            End Using

            ' Lines in the file read "head;prefix+axis;value". The prefix is "r" when bit 4 of the
            ' row's laserActif is set and "v" otherwise, e.g. "2;rtilt;<tilt + 37>".
            Dim c = If((row.laserActif And 4) <> 0, "r", "v")
            Dim lines = File.ReadAllLines("Config/LASERSCalibration.cfg")
            Assert.Contains($"2;{c}x;{row.PosActuelTranslation.Text}", lines)
            Assert.Contains($"2;{c}tilt;{tilt + 37}", lines)
            Assert.Contains($"2;{c}rot;{rot + 37}", lines)
            Assert.Equal(reportCount + 1, Directory.GetFiles(reports).Length)
        Finally
            ' The cleanup order matters. The file text and the head's calibrations for keys 4 and
            ' 2 are restored, and backups are deleted, so later tests see the state from before
            ' this test.
            form.Dispose()
            File.WriteAllText("Config/LASERSCalibration.cfg", saved)
            DeleteBackups("LASERSCalibration.cfg.*.bak")
            head.SetCalibration(4, red)
            head.SetCalibration(2, green)
        End Try
    End Sub

    <Fact>
    Public Sub PhantomConfigurationShowsItsCheckThenSavesWhatWasTypedWithItsBackup()
        ServiceFactory.Instance.CreateUtilisateurService().SetCurrentUser("maintuser")
        Dim config = ServiceFactory.Instance.GetConfigurationService()
        Dim saved = File.ReadAllText("Config/Phantom.xml")
        Dim dialog As New IHM_ConfiguratonFantome()
        dialog.Show()
        Try
            Using closer As New DialogCloser()
                ' A non-numeric sample count must be refused with one message and leave
                ' Phantom.xml untouched.
                dialog.T_Samples.Text = "abc"
                dialog.B_Save.PerformClick()
                Assert.Equal(1, closer.Shown)
                Assert.Equal(saved, File.ReadAllText("Config/Phantom.xml"))

                dialog.T_Samples.Text = "7"
                dialog.T_TargetRadius.Text = "12"
                ' The fifth-index cell of the first cell row and the eighth-index cell of the
                ' first head row are edited. The reload below checks them as CellOrientation(2)
                ' and as the first configuration's Focus.
                dialog.DGV_Cellules.Rows(0).Cells(5).Value = True
                dialog.DGV_Tetes.Rows(0).Cells(8).Value = 1500.5
                dialog.B_Save.PerformClick()
                ' The second message follows a successful save, which also leaves a timestamped
                ' backup.
                Assert.Equal(2, closer.Shown)
            End Using
            Assert.NotEmpty(Directory.GetFiles("Config", "Phantom.xml.*.bak"))

            ' The check goes through a reload from disk, so it proves the typed values were
            ' written to the file, not only held by the dialog.
            config.ChargementConfigurationFantome()
            Dim common = config.PhantomCommonConfig
            Assert.Equal(7, common.FilterStrength)
            Assert.Equal(12, common.TargetRadius)
            Assert.True(common.CellOrientation(2))
            ' The first head row maps to the first automatically calibrable head's rail address;
            ' the first configuration entry of that rail must hold the typed focus.
            Assert.Equal(1500.5, common.GetHeadConfiguration(HitSystem.Instance.TetesMap.Values.First(Function(h) h.IsCalibrableAuto).RailAdr)(0).Focus)
        Finally
            dialog.Dispose()
            File.WriteAllText("Config/Phantom.xml", saved)
            DeleteBackups("Phantom.xml.*.bak")
            ' The file is restored and reloaded, so the configuration service holds the original
            ' values again for later tests.
            config.ChargementConfigurationFantome()
        End Try
    End Sub

    <Fact>
    Public Sub SmartCalibrationLeavesOutEveryHeadThatCannotBeCalibratedAutomatically()
        ' Only the heads that can already be calibrated automatically are listed.
        Dim heads = HitSystem.Instance.TetesMap.Values.Where(Function(h) h.IsCalibrableAuto).ToList()
        Dim manual = heads.Take(2).ToList()
        Try
            ' Setting 63 is set to "false" on the first two listed heads by a late-bound call
            ' through CObj, and reset to "true" in Finally.
            manual.ForEach(Sub(h) Call CObj(h).Configure(63, "false"))
            ' The constructor alone removes from the list it is given every head that no longer
            ' qualifies; the screen is disposed at once because only the list matters here.
            Call New UserControlCalibrationAutomatiqueContainer(heads).Dispose()
            Assert.Empty(heads.Intersect(manual))
        Finally
            manual.ForEach(Sub(h) Call CObj(h).Configure(63, "true"))
        End Try
    End Sub

    <Fact>
    Public Sub SmartCalibrationAlignsTheCheckedColourWithProgressAndStopsOnArreter()
        ServiceFactory.Instance.CreateUtilisateurService().SetCurrentUser("maintuser")
        Dim head = HitSystem.Instance.TetesMap(2)
        ' The red calibration is kept to prove that a stopped run leaves it unchanged.
        Dim red = head.GetCalibration(4)
        Dim screen As New UserControlCalibrationAutomatiqueContainer(New List(Of ILaserHead) From {head})
        Dim form = Host(screen)
        Try
            Dim row = screen.GB_Calibration.Controls.OfType(Of UserControlCalibrationAutomatique)().Single()
            ' With green unchecked, only the red alignment runs.
            row.CB_Vert.Checked = False
            Dim buttons = screen.Controls.OfType(Of UserControlCalibrationAutomatiqueButtons)().Single()
            Dim limit = Date.Now.AddSeconds(60)
            ' B_Demarrer's click blocks while the run goes on, so this timer only ticks because
            ' the run pumps messages. The timer stops the run once the log shows "Distance" or
            ' after 60 seconds, whichever comes first.
            Using closer As New DialogCloser(), stopper As New Timer With {.Interval = 100}
                AddHandler stopper.Tick, Sub()
                                             If screen.RTB_fildeleau.Text.Contains("Distance") OrElse Date.Now > limit Then buttons.B_ArretCalibration.PerformClick()
                                         End Sub
                stopper.Start()
                buttons.B_Demarrer.PerformClick()
                Assert.Equal(1, closer.Shown)
            End Using
            Assert.Contains("Sagittal Rouge", screen.RTB_fildeleau.Text)
            Assert.Contains("Distance to center", screen.RTB_fildeleau.Text)
            ' After a stop, no new translation is proposed and the head's red calibration is
            ' unchanged, but both Start and Save are enabled again.
            Assert.Equal("", row.TB_New_Translation_Rouge.Text)
            Assert.Equal(red, head.GetCalibration(4))
            Assert.True(buttons.B_Demarrer.Enabled)
            Assert.True(screen.B_SaveCalibration.Enabled)
        Finally
            form.Dispose()
        End Try
    End Sub
End Class
