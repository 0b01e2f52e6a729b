Imports System.IO
Imports System.IO.Compression
Imports LanbeLio.My.Resources
Imports WelviMex.BObjects
Imports WelviMex.Services

''' <summary>
''' Administration: the users' forms on the program's user file, and the support file.
''' </summary>
<Collection("started program")>
Public Class UsersTests
    ''' <summary>
    ''' Paths are relative to the current directory, which the fixture sets to the output folder;
    ''' OnUserFile snapshots both files.
    ''' </summary>
    Private Shared ReadOnly CredFiles As String() = {"Config/Lasers.cred", "Config/Backup/Lasers.cred"}

    ''' <summary>
    ''' Runs the action, answers Yes to each message box it shows and returns their texts.
    ''' </summary>
    Private Shared Function BoxesShownBy(action As Action) As List(Of String)
        ' The texts list is returned from inside Using; disposing the closer stops its timer, but
        ' the list stays valid and holds one entry per modal dialog.
        Using closer As New DialogCloser(answerYes:=True)
            action()
            Return closer.Texts
        End Using
    End Function

    ''' <summary>
    ''' Runs the action on the user file and puts the file back as it was (a failed write shows a box).
    ''' </summary>
    Private Shared Sub OnUserFile(action As Action, ParamArray added As String())
        ' Keeps each file's bytes, or Nothing when the file is absent, so that cleanup deletes a
        ' file the test created.
        Dim saved = CredFiles.ToDictionary(Function(p) p, Function(p) If(File.Exists(p), File.ReadAllBytes(p), Nothing))
        Try
            action()
        Finally
            ' The added users are first deleted through the service, with every box answered Yes,
            ' and the saved bytes are then written back, so the files end exactly as before
            ' whatever the deletion wrote.
            For Each user In added
                BoxesShownBy(Sub() ServiceFactory.Instance.CreateUtilisateurService().UserDelete(user))
            Next
            For Each kv In saved
                If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub UsersAddedModifiedAndDeletedThroughTheFormsAreReloadedAndSetTheMenus()
        OnUserFile(
            Sub()
                Dim list = LanbeLio.My.MyProject.Forms.IHM_ListingUtilisateurs
                list.Show()
                ' With no row selected, as when the list is empty, Modifier and Supprimer do nothing.
                list.DGV_Utilisateurs.ClearSelection()
                ' Each click must show no box at all.
                For Each button In {list.Btn_modify, list.Btn_remove}
                    Assert.Empty(BoxesShownBy(AddressOf button.PerformClick))
                Next
                ' Each entry holds the user name, last name, first name and profile; both users
                ' get the password "p".
                For Each u In {({"t5qa", "Martin", "Alice", SystemUser.QA}), ({"t5clin", "Durand", "Bob", SystemUser.CLINICAL})}
                    Dim add As New IHM_AjouterUtilisateur()
                    add.Show()
                    add.TB_Username.Text = u(0) : add.TB_Nom.Text = u(1) : add.TB_Prenom.Text = u(2)
                    add.TB_Password.Text = "p" : add.TB_Confirmation.Text = "p" : add.CB_Profil.SelectedItem = u(3)
                    ' A successful Valider shows no box and disposes the form.
                    Assert.Empty(BoxesShownBy(Sub() add.B_Valider.PerformClick()))
                    Assert.True(add.IsDisposed)
                Next
                Dim rows = list.DGV_Utilisateurs.Rows.Cast(Of DataGridViewRow)().ToList()
                ' The list refreshes with the new user as its last row, showing the profile by
                ' name.
                Assert.Equal({"t5clin", "Durand", "Bob", "CLINICAL"}, rows.Last().Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))

                Dim modify As New IHM_ModifierUtilisateur() With {.SystemUserCourant = ServiceFactory.Instance.CreateUtilisateurService().UserGet("t5qa")}
                modify.Show()
                Assert.Equal("Alice", modify.TB_Prenom.Text)
                modify.TB_Nom.Text = "Roy" : modify.TB_Password.Text = "p2" : modify.TB_Confirmation.Text = "p2"
                Assert.Empty(BoxesShownBy(Sub() modify.B_Valider.PerformClick()))

                ' The last row selected, as a user picks it before Supprimer.
                list.DGV_Utilisateurs.CurrentCell = list.DGV_Utilisateurs.Rows(rows.Count - 1).Cells(0)
                ' Supprimer asks for confirmation with the user name before the message; answered
                ' Yes, it removes one row from the list.
                Assert.Equal({"t5clin : " & Messages.Alert_Voulezvousvraimentsupprimerlutilisateur}, BoxesShownBy(Sub() list.Btn_remove.PerformClick()))
                Assert.Equal(rows.Count - 1, list.DGV_Utilisateurs.Rows.Count)
                list.Dispose()

                ' As after a restart: a new service reads the user file.
                Dim reloaded = CType(Activator.CreateInstance(GetType(IUtilisateurService).Assembly.GetType("WelviMex.Services.Impl.UtilisateurService"), True), IUtilisateurService)
                ' Creating the service through reflection, with non-public constructors allowed,
                ' gives an instance that reads the user file afresh instead of reusing the shared
                ' one.
                Assert.Null(reloaded.UserGet("t5clin"))
                Assert.True(reloaded.UserCheck("t5qa", "p2"))
                Assert.Equal("Roy Alice QA", String.Join(" ", reloaded.UserGet("t5qa").Nom, reloaded.UserGet("t5qa").Prenom, reloaded.UserGet("t5qa").IdProfil))

                ' A QA profile may open the users menu but not the hardware menu.
                Dim main = StartedProgram.SignIn("t5qa", "p2")
                Assert.True(main.UtilisateursToolStripMenuItem.Available)
                Assert.False(main.MaterielToolStripMenuItem.Available)
                main.CloseSessionToolStripMenuItem.PerformClick()
                LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
            End Sub, "t5qa", "t5clin")
    End Sub

    ''' <summary>
    ''' Clicks Valider through the checks both forms make, one field filled at a time, then with
    ''' each of the given user names.
    ''' </summary>
    Private Shared Function ChecksOf(form As Form, ParamArray names As String()) As List(Of String)
        form.Show()
        ' Find searches nested controls too, and Single requires exactly one control with each
        ' name.
        Dim ctl = Function(name As String) form.Controls.Find(name, True).Single()
        ' Single requires each click to show exactly one box.
        Dim valider = Function() BoxesShownBy(Sub() CType(ctl("B_Valider"), Button).PerformClick()).Single()
        CType(ctl("CB_Profil"), ComboBox).SelectedIndex = -1
        ctl("TB_Username").Text = "" : ctl("TB_Password").Text = "" : ctl("TB_Confirmation").Text = ""
        ' With every field empty, the profile check comes first; each step below then fills one
        ' field, so each click reaches the next check: password, confirmation, mismatch ("q"
        ' against "p"), and finally the empty user name.
        Dim shown As New List(Of String) From {valider()}
        CType(ctl("CB_Profil"), ComboBox).SelectedIndex = 1
        shown.Add(valider())
        ctl("TB_Password").Text = "p" : shown.Add(valider())
        ctl("TB_Confirmation").Text = "q" : shown.Add(valider())
        ctl("TB_Confirmation").Text = "p" : shown.Add(valider())
        ' Each name is tried with all other fields valid, so its box comes from the name checks
        ' alone.
        For Each name In names
            ctl("TB_Username").Text = name : shown.Add(valider())
        Next
        form.Dispose()
        Return shown
    End Function

    <Fact>
    Public Sub AddAndModifyFormsShowTheMessageOfEachCheck()
        OnUserFile(
            Sub()
                Dim service = ServiceFactory.Instance.CreateUtilisateurService()
                ' The expected order matches the steps in ChecksOf, ending with the refusal of
                ' "t5;x" for its semicolon.
                Dim checks = {Messages.Alert_Mercideselectionnerunprofil, Messages.Alert_Mercidesaisirlemotdepassedelutilisateur,
                    Messages.Alert_Mercidesaisirlaconfirmationdumotdepassedelutilisateur, Messages.Alert_Lesdeuxmotsdepassesnecorrespondentpas,
                    Messages.Alert_Mercidesaisirleusernamedelutilisateur, WelviMex.Properties.Messages.Erreur_NoSemicolon}
                ' The add form also rejects an existing user name, "maintuser".
                Assert.Equal(checks.Append(WelviMex.Properties.Messages.Erreur_UtilisateurExistant), ChecksOf(New IHM_AjouterUtilisateur(), "t5;x", "maintuser"))

                ' The service accepts empty last and first names and shows no box.
                Assert.Empty(BoxesShownBy(Sub() service.UserAdd("", "", "p", "t5mod", SystemUser.QA)))
                Dim count = service.UsersListGet().Count
                Assert.Equal(checks, ChecksOf(New IHM_ModifierUtilisateur() With {.SystemUserCourant = service.UserGet("t5mod")}, "t5;x"))
                ' An unchanged count shows that none of the modify form's failed checks added a
                ' user.
                Assert.Equal(count, service.UsersListGet().Count)
                ' A semicolon in the password makes UserAdd throw the base Exception type, which
                ' Assert.Throws requires exactly, without showing any box.
                Assert.Empty(BoxesShownBy(Sub() Assert.Throws(Of Exception)(Sub() service.UserAdd("", "", "p;", "t5x", SystemUser.QA))))
            End Sub, "t5mod", "t5x")
    End Sub

    <Fact>
    Public Sub SupportFileZipsLogConfigAndSettingsOnTheDesktopOrSaysWhyNot()
        ' The folder is not created yet, so the first support-file attempt finds no desktop.
        Dim desktop = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Desktop5")
        Dim logFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log", "t5.log")
        Directory.CreateDirectory(Path.GetDirectoryName(logFile))
        File.WriteAllText(logFile, "t5")
        ' Mono reads the Desktop folder from XDG_DESKTOP_DIR first.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desktop)
        Dim main = StartedProgram.SignIn("maintuser", "SUPERPASS_PLACEHOLDER")
        Try
            Dim make = Function() BoxesShownBy(Sub() main.CreateSupportFileToolStripMenuItem.PerformClick()).Single()
            ' Without the desktop folder, the single box starts with PackNotAvailable.
            Assert.StartsWith(Messages.PackNotAvailable, make())
            Directory.CreateDirectory(desktop)
            Dim zipName = LanbeLio.My.MyProject.Application.Info.AssemblyName & ".zip"
            ' Once the folder exists, the box names the zip after the assembly.
            Assert.Equal(String.Format(Messages.PackCreated, zipName), make())
            ' The archive holds the log folder under "log/", the settings file at its root and
            ' three configuration files under "config/".
            Using archive = ZipFile.OpenRead(Path.Combine(desktop, zipName))
                Dim names = archive.Entries.Select(Function(e) e.FullName).ToList()
                Assert.Contains("log/t5.log", names)
                Assert.Contains("LasersSettings.config", names)
                For Each cfg In {"LASERSConfigXYZ.cfg", "LASERSCalibration.cfg", "Phantom.xml"}
                    Assert.Contains("config/" & cfg, names)
                Next
            End Using
        Finally
            ' Restores the environment variable, removes the desktop and the test log, and closes
            ' the session whether or not the checks passed.
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Nothing)
            If Directory.Exists(desktop) Then Directory.Delete(desktop, True)
            File.Delete(logFile)
            main.CloseSessionToolStripMenuItem.PerformClick()
            LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
        End Try
    End Sub
End Class
