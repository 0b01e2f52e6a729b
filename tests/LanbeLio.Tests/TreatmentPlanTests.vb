Imports System.Globalization
Imports System.IO
Imports WelviMex
Imports WelviMex.BObjects
Imports WelviMex.Hardware
Imports WelviMex.Services
Imports WelviMex.TPS

''' <summary>
''' Treatment plans: import from the TPS sources (the shipped folder source, whose TPS folder holds
''' the plans of tests/LanbeLio.Tests/Plans, and an FTP server), session playback, static phantom.
''' </summary>
<Collection("started program")>
Public Class TreatmentPlanTests

    ''' <summary>
    ''' Picks the source and the file in the import dialog as a user does, then Open.
    ''' </summary>
    Private Shared Function ImportThroughDialog(sourceIndex As Integer, fileName As String) As RtPlan
        Dim dialog As New IHM_ImportationSelectionFichier()
        dialog.Show()
        Application.DoEvents()
        dialog.LBox_TPS.SelectedIndex = sourceIndex
        ' Linux files carry no archive bit, so only "all files" lists them.
        dialog.CBox_AllFiles.Checked = True
        ' Single throws unless exactly one listed item has this text, so a file that the source
        ' does not list, or lists twice, fails here rather than opening some other plan.
        dialog.LV_TpsFiles.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = fileName).Selected = True
        dialog.BT_Ouvrir.PerformClick()
        ' Open is expected to close and dispose the dialog once the plan is parsed, and the plan
        ' is then read from ParsedSeance on the disposed form.
        Assert.True(dialog.IsDisposed)
        Return dialog.ParsedSeance
    End Function

    ''' <summary>
    ''' Parses the file by name through Ouvrir_Direct, without showing the dialog or choosing a
    ''' source, and returns the parsed plan.
    ''' </summary>
    Private Shared Function OpenDirect(fileName As String) As RtPlan
        Dim importer As New IHM_ImportationSelectionFichier()
        importer.Ouvrir_Direct(fileName)
        Return importer.ParsedSeance
    End Function

    ''' <summary>
    ''' Each axis must sit within 0.3 of the expected value; for x = 12.5 the X position must lie
    ''' between 12.2 and 12.8.
    ''' </summary>
    Private Shared Sub AssertHeadsAt(x As Double, y As Double, z As Double)
        Dim deplacement = ServiceFactory.Instance.GetDeplacementService()
        Assert.InRange(deplacement.getCurrentPosition(AxeEnum.X), x - 0.3, x + 0.3)
        Assert.InRange(deplacement.getCurrentPosition(AxeEnum.Y), y - 0.3, y + 0.3)
        Assert.InRange(deplacement.getCurrentPosition(AxeEnum.Z), z - 0.3, z + 0.3)
    End Sub

    ''' <summary>
    ''' Hosts the session control in a 1000 by 800 form and shows it, so its buttons can be clicked
    ''' as on screen; callers close it later through ParentForm.
    ''' </summary>
    Private Shared Function ShowSession(plan As RtPlan) As UserControlDeroulementSeance
        Dim host As New Form With {.ClientSize = New Drawing.Size(1000, 800)}
        Dim seance As New UserControlDeroulementSeance(plan)
        host.Controls.Add(seance)
        host.Show()
        Application.DoEvents()
        Return seance
    End Function

    <Fact>
    Public Sub FolderSourceOpensTheIniPlanThroughTheImportDialog()
        ' Texts gets one entry for every modal dialog, holding Nothing for those that are not
        ' message boxes, so asserting it empty means the import showed no dialog at all.
        Using guard As New DialogCloser()
            Dim plan = ImportThroughDialog(0, "ini_plan.txt")
            Assert.Empty(guard.Texts)
            Assert.Equal({"PAT-1001", "Martin", "Claire"}, {plan.PlanPatient.TpsId, plan.PlanPatient.Name, plan.PlanPatient.FirstName})
            ' The shipped source reads dates day first.
            Assert.Equal(New DateTime(2024, 6, 5, 10, 30, 0), plan.PlanDate)
            ' The positions are flattened across fields in order, so F1 begins ISO1, P1, P2, and
            ' Positions(2) of the first field is P2.
            Assert.Equal({"F1", "F2"}, plan.FieldsList.Select(Function(f) f.TpsId))
            Assert.Equal({"ISO1", "P1", "P2", "ISO2", "P3"}, plan.FieldsList.SelectMany(Function(f) f.Positions).Select(Function(p) p.Comment))
            Assert.Equal(-12.5, plan.FieldsList(0).Positions(2).ZCoordinate)
        End Using
    End Sub

    <Fact>
    Public Sub FtpSourceOpensTheDtpsPlanThroughTheImportDialog()
        ' A real FTP server (Debian's python3-pyftpdlib) on a free loopback port, serving the output folder.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        ' Binding to port 0 lets the system pick a free loopback port, and the listener is stopped
        ' at once so the FTP server can bind that port.
        Dim portNumber = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        ' The server serves the output folder, so the FTP source's "TPS" directory is the same
        ' folder that the shipped folder source reads.
        Dim server = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {portNumber} -d ""{AppDomain.CurrentDomain.BaseDirectory}""") With {.UseShellExecute = False})
        ' "DD/MM" makes this source read dates day first; the test expects the source listed at
        ' index 1 of the dialog, after the shipped folder source.
        Dim source = TpsSourceFactory.Instance.CreateTpsSource(New TpsSourceDefinition With {
            .SourceName = "PlansFTP", .SourceType = TPSSourceTypeEnum.FTP, .ServerName = "127.0.0.1", .ServerPort = portNumber, .Directory = "TPS", .DateFormat = "DD/MM"})
        HitSystem.Instance.AddTpsSource(source)
        Dim tps = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TPS")
        ' A copy whose name contains spaces, overwritten if an earlier run left one behind.
        File.Copy(Path.Combine(tps, "dtps_plan.txt"), Path.Combine(tps, "dtps plan copy.txt"), True)
        Try
            ' Tries to connect up to 50 times, 200 ms apart (about 10 s), until the server
            ' accepts; if it never does, the loop ends and the import below fails.
            For i = 1 To 50
                Try
                    Using New Net.Sockets.TcpClient("127.0.0.1", portNumber)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(200)
                End Try
            Next
            Using guard As New DialogCloser()
                Dim plan = ImportThroughDialog(1, "dtps_plan.txt")
                Assert.Empty(guard.Texts)
                Assert.Equal({"PAT-2002", "Durand", "Paul"}, {plan.PlanPatient.TpsId, plan.PlanPatient.Name, plan.PlanPatient.FirstName})
                Assert.Equal(New DateTime(2024, 2, 14, 9, 15, 0), plan.PlanDate)
                Dim iso = plan.FieldsList.Single().Positions.Single()
                Assert.Equal({12.5, -8.0, 20.0}, {iso.XCoordinate, iso.YCoordinate, iso.ZCoordinate})
                ' A name with spaces is listed whole and downloads.
                Assert.Equal("PAT-2002", ImportThroughDialog(1, "dtps plan copy.txt").PlanPatient.TpsId)
            End Using
        Finally
            ' Runs whether or not the test passed: removes the copy, unregisters the source so
            ' other tests see only the shipped one, and kills the server and waits for its exit.
            File.Delete(Path.Combine(tps, "dtps plan copy.txt"))
            HitSystem.Instance.TpsSources.Remove(source)
            server.Kill()
            server.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub DirectFileOpensThePinnaclePlanWithoutTheDialog()
        Using guard As New DialogCloser()
            Dim plan = OpenDirect("pinnacle_plan.txt")
            Assert.Empty(guard.Texts)
            Assert.Equal({"PAT-3003", "Bernard", "Luc"}, {plan.PlanPatient.TpsId, plan.PlanPatient.Name, plan.PlanPatient.FirstName})
            ' DateOfBirth is nullable; reading Value throws if the parser left it empty.
            Assert.Equal(New DateTime(1958, 7, 15), plan.PlanPatient.DateOfBirth.Value)
            Assert.Equal(New DateTime(2024, 3, 15, 14, 30, 0), plan.PlanDate)
            Assert.Equal(3, plan.FieldsList.Single().Positions.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticPlaybackReachesTheCheckedPositionsAndQuitReturnsToZero()
        Using guard As New DialogCloser()
            Dim seance = ShowSession(OpenDirect("ini_plan.txt"))
            LanbeLio.My.MySettingsProperty.Settings.TPSTimer = 1
            ' P1 unchecked: the playback skips it.
            seance.ChampsTreeView.Nodes(0).Nodes(1).Checked = False
            ' The journal is read right after the click, so playback is expected to have finished
            ' by the time PerformClick returns.
            seance.B_DemarrerAutomatique.PerformClick()

            Dim expected = {({10.0, -20.0, 15.0}), ({10.0, 30.0, -12.5}), ({-15.0, 5.0, 40.0}), ({-30.0, 5.0, 40.0})}
            Assert.Equal(expected.Length, seance.DGV_Journal.Rows.Count)
            For i = 0 To expected.Length - 1
                For axis = 0 To 2
                    ' Cells 2 to 4 hold the reached X, Y and Z as invariant-culture text; row 1 is
                    ' P2, whose Z of -12.5 is the value checked in the folder-source test.
                    Dim reached = Double.Parse(CStr(seance.DGV_Journal.Rows(i).Cells(2 + axis).Value), CultureInfo.InvariantCulture)
                    Assert.InRange(reached, expected(i)(axis) - 0.3, expected(i)(axis) + 0.3)
                Next
            Next
            ' After playback the heads stay at the last position, P3.
            AssertHeadsAt(-30, 5, 40)

            ' Set one second back so that a report written in the same second as the click still
            ' counts despite timestamp granularity.
            Dim quitTime = DateTime.Now.AddSeconds(-1)
            seance.Quitter.PerformClick()
            AssertHeadsAt(0, 0, 0)
            ' Quit has returned the heads to zero, but BackgroundWorker1 may still be busy;
            ' pumping messages for up to 30 s lets it finish and lets its handlers run on the UI
            ' thread.
            Dim deadline = DateTime.Now.AddSeconds(30)
            While seance.BackgroundWorker1.IsBusy AndAlso DateTime.Now < deadline
                Application.DoEvents()
            End While
            Dim reports = ServiceFactory.Instance.CreateArchivageService().GetCQRep(ArchiveType.Deplacement)
            ' Some CSV line in the movement archive folder must start with the patient's TPS id
            ' followed by a semicolon.
            Assert.Contains(Directory.GetFiles(reports, "*.csv").SelectMany(Function(f) File.ReadAllLines(f)), Function(l) l.StartsWith("PAT-1001;"))
            ' The day's report can be written again, as on the next Quit.
            Dim pdf = ServiceFactory.Instance.CreateControleQualiteService().GenererRapportHistoriqueDeplacement(HitSystem.Instance)
            ' Generating the movement history report a second time must rewrite the file, not
            ' fail, so its write time is at or after the quit.
            Assert.True(File.GetLastWriteTime(pdf) >= quitTime)
            Assert.Empty(guard.Texts)
            seance.ParentForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SemiAutomaticNextPreviousAndResetMoveTheHeads()
        Using guard As New DialogCloser()
            Dim seance = ShowSession(OpenDirect("pinnacle_plan.txt"))
            seance.B_DemarrerSemiAutomatique.PerformClick()
            ' Starting semi-automatic mode leaves the heads where they are until Suivant is
            ' clicked.
            AssertHeadsAt(0, 0, 0)
            seance.B_Suivant.PerformClick()
            AssertHeadsAt(12.5, -4, 7.5)
            seance.B_Suivant.PerformClick()
            AssertHeadsAt(-20, 15, -5)
            ' After two Suivant clicks the button is disabled, so no position follows (-20, 15,
            ' -5).
            Assert.False(seance.B_Suivant.Enabled)
            seance.B_Precedent.PerformClick()
            AssertHeadsAt(12.5, -4, 7.5)
            ' Playback is stopped before Reset, which must bring the heads back to zero.
            seance.B_Arreter.PerformClick()
            seance.B_Reset.PerformClick()
            AssertHeadsAt(0, 0, 0)
            Assert.Empty(guard.Texts)
            seance.ParentForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub StaticPhantomOpensInTheSessionScreen()
        Using guard As New DialogCloser()
            Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
            main.StaticPhantomToolStripMenuItem.PerformClick()
            ' The menu item places exactly one session control in the main window's PanelBase.
            Dim seance = main.PanelBase.Controls.OfType(Of UserControlDeroulementSeance)().Single()
            Assert.Equal("STATIC-PHANTOM", seance.Lbl_idTpsValue.Text)
            ' The phantom's tree has two fields, the first with one position and the second with
            ' four.
            Assert.Equal({1, 4}, seance.ChampsTreeView.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Nodes.Count))
            seance.Quitter.PerformClick()
            Assert.Empty(main.PanelBase.Controls.OfType(Of UserControlDeroulementSeance)())
            Assert.Empty(guard.Texts)
            ' Closes the session, then disposes the default LoginForm1 instance so that none is
            ' left for the next test that signs in.
            main.CloseSessionToolStripMenuItem.PerformClick()
            LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
        End Using
    End Sub
End Class
