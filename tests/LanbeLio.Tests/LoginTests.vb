Imports LanbeLio.My.Resources
Imports WelviMex.Hardware

''' <summary>
''' This class shares the "started program" collection, so its tests never run at the same time as
''' the others, which use the same HitSystem and main window.
''' </summary>
<Collection("started program")>
Public Class LoginTests

    <Fact>
    Public Sub LoginChecksFieldsThenOpensTheMainWindowWithTheSideMenuAndCloseSessionReturns()
        Dim login As New LoginForm1()
        login.Show()
        ' Submitting with both fields empty must show the missing-fields alert in the form itself.
        login.B_Valider.PerformClick()
        Assert.Equal(Messages.Alert_Mercidesaisirunusernameetunpassword, login.MsgTextBox.Text)
        login.TB_Username.Text = "maintuser"
        login.TB_Password.Text = "wrong"
        login.B_Valider.PerformClick()
        Assert.Equal(Messages.Alert_Motdepasseerrone, login.MsgTextBox.Text)
        login.TB_Password.Text = "SUPERPASS_PLACEHOLDER"
        login.B_Valider.PerformClick()
        ' DoEvents lets the main window that opens on a valid sign-in become visible.
        Application.DoEvents()

        Dim main = LanbeLio.My.MyProject.Forms.Form01_appli
        Assert.True(main.Visible)
        Dim items = main.MenuEtatTete.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToList()
        ' The side menu has one entry per head plus one entry for all heads.
        Assert.Equal(HitSystem.Instance.TetesMap.Count + 1, items.Count)
        For Each head In HitSystem.Instance.TetesMap.Values
            Assert.Contains(head.TypeTete, items)
        Next

        ' Closing the session takes the window's head status handler off the system.
        Dim statusEvent = GetType(HitSystem).Assembly.GetType("WelviMex.Hardware.Impl.Head").GetField("HeadStatusChangeSystemEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' Reads the private static event field on Head by reflection and counts its handlers, with
        ' 0 when the field is Nothing.
        Dim handlers = Function() If(CType(statusEvent.GetValue(Nothing), [Delegate])?.GetInvocationList().Length, 0)
        Dim signedIn = handlers()
        main.CloseSessionToolStripMenuItem.PerformClick()
        Assert.Equal(signedIn - 1, handlers())
        Assert.True(main.IsDisposed)
        Assert.True(LanbeLio.My.MyProject.Forms.LoginForm1.Visible)
        LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithNoHeadConfigured()
        ' The entries are copied before clearing, so the shared map can be refilled in Finally.
        Dim heads = HitSystem.Instance.TetesMap.ToList()
        Dim main As New Form01_appli()
        ' The map is cleared after construction but before Show, so loading builds the menus from
        ' an empty map.
        HitSystem.Instance.TetesMap.Clear()
        Try
            Using closer As New DialogCloser()
                main.Show()
                Application.DoEvents()
                Assert.Equal(0, closer.Shown)
            End Using
            ' Only the entry for all heads remains.
            Assert.Equal(1, main.MenuEtatTete.Items.Count)
        Finally
            For Each head In heads
                HitSystem.Instance.TetesMap.Add(head)
            Next
            main.CloseSessionToolStripMenuItem.PerformClick()
            LanbeLio.My.MyProject.Forms.LoginForm1.Dispose()
        End Try
    End Sub
End Class
