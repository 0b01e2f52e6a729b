' Builds an auto-test screen with one UserControlAutoTest panel for each present laser head,
' stacked inside GB_AutoTest, and a button strip below the group box. The start and
' continuous-test buttons run the rail, tilt and rotation tests of the auto-test service
' synchronously on the UI thread. Each test reports through a progress callback that updates the
' matching bar on the button strip, refreshes every head panel and pumps window messages. The
' shared _stopping flag is set by the stop button and returned by each callback, and SetupAction
' and TeardownAction must bracket every run.
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services

Public Class UserControlAutoTestContainer

    Public Sub New(objectTete As IList(Of ILaserHead))
        InitializeComponent()
        _objectTete = objectTete
    End Sub

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("UserControlAutoTestContainer")
    Private _objectTete As IList(Of ILaserHead)
    Private _panelContainer As Panel
    Private _previousPoint As Point
    Private _userControlAutoTest As List(Of UserControlAutoTest) = New List(Of UserControlAutoTest)()
    Private _buttons As UserControlAutoTestButtons
    ''' <summary>
    ''' Both services are requested from the factory once, when this control is constructed, and are
    ''' reused for every test run.
    ''' </summary>
    Private _autoTestService As IAutoTestService = ServiceFactory.Instance.CreateAutoTestService()
    Private _controleQualite As IControleQualiteService = ServiceFactory.Instance.CreateControleQualiteService()
    ''' <summary>
    ''' Written by the stop button and read back by every progress callback and by the continuous
    ''' loop; SetupAction and TeardownAction reset it to False.
    ''' </summary>
    Private _stopping As Boolean

    Delegate Sub CloseUserControlEventHandler()
    Event CloseUserControl As CloseUserControlEventHandler

    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub
    Private TestStart As DateTime
    Private TestEnd As DateTime
    Private _nombreIteration As Integer = 0
    Private _testAcheve As Boolean

    ''' <summary>
    ''' Panels start at (10,50), and each InitControl call returns the point just below the panel it
    ''' placed. With panels of height 80, they land at y=50, y=130 and y=210, and their colours run
    ''' LightGray, White, LightGray.
    ''' </summary>
    Private Sub UserControlAutoTestLoad(sender As Object, e As EventArgs) Handles Me.Load
        Dim position As Point = New Point(10, 50)
        Try
            If (_objectTete IsNot Nothing) Then
                Dim firstLap = True
                For Each head In _objectTete
                    ' A head whose PresenceTete is False gets no panel and does not flip firstLap,
                    ' so the colour alternation counts only the heads that are shown.
                    If (head.PresenceTete) Then
                        If (firstLap) Then
                            position = InitControl(head, position, Color.LightGray)
                            firstLap = Not firstLap
                        Else
                            position = InitControl(head, position, Color.White)
                            firstLap = Not firstLap
                        End If
                    End If
                Next
            End If

            ' Runs even when _objectTete is Nothing, so the button strip exists with no head
            ' panels.
            InitControlButtons(position)
        Catch ex As Exception
            log.ErrorFormat("UserControlAutoTestLoad: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub Quitter_Click(sender As Object, e As EventArgs) Handles B_Quitter.Click
        Try
            ' The calibration move and the refresh come before the close event, so an exception in
            ' either keeps the control open and shows the error.
            HitSystem.Instance.GoToCalibration()
            Me.Refresh()
            RaiseCloseUserControl()
        Catch ex As Exception
            log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the panel both to GB_AutoTest and to _userControlAutoTest, which the progress callbacks
    ''' walk, and returns the point where the next panel should start.
    ''' </summary>
    Public Function InitControl(laserHead As Hardware.ILaserHead, position As Point, backColor As Color) As Point
        Dim control As UserControlAutoTest = New UserControlAutoTest(laserHead)
        control.NomLaser.Text = laserHead.TypeTete

        control.Location = position
        control.BackColor = backColor
        control.InitTrackBars()
        GB_AutoTest.Controls.Add(control)
        _userControlAutoTest.Add(control)

        Return New Point(control.Location.X, control.Location.Y + control.Height)
    End Function

    Public Property Panel As Panel
        Get
            Return _panelContainer
        End Get
        Set(value As Panel)
            _panelContainer = value
        End Set
    End Property

    Public Property ListUserControl As List(Of UserControlAutoTest)
        Get
            ' Returns the live list that the callbacks iterate, so changes made through it affect
            ' which panels are refreshed.
            Return _userControlAutoTest
        End Get
        Set(value As List(Of UserControlAutoTest))

        End Set
    End Property


    Private Sub InitControlButtons(Position As Point)
        _buttons = New UserControlAutoTestButtons()
        ' The strip is placed 2 pixels below the bottom edge of GB_AutoTest, using the group box's
        ' bounds and not the position of the last head panel.
        _buttons.Location = New System.Drawing.Point(GB_AutoTest.Location.X, GB_AutoTest.Location.Y + GB_AutoTest.Height + 2)
        AddHandler _buttons.DemarrerTestClicked, AddressOf OnDemarrerTestClicked
        AddHandler _buttons.StopTestClicked, AddressOf OnStopTestClicked
        AddHandler _buttons.btn_testContinu.Click, AddressOf OnDemarrerTestContinuClicked
        Controls.Add(_buttons)
    End Sub

    Private Sub OnDemarrerTestClicked(sender As System.Object, e As System.EventArgs)
        Try
            _nombreIteration += 1
            TestStart = DateTime.Now
            SetupAction()
            ' The checked tests run in a fixed order of rail, tilt, rotation, and each call
            ' returns before the next one starts.
            If CB_Translation.Checked = True Then
                _autoTestService.TestRail(AddressOf RailAutoTestProgress)
            End If
            If CB_Tilt.Checked = True Then
                _autoTestService.TestTeta(AddressOf TetaAutoTestProgress)
            End If

            If CB_Rotation.Checked = True Then
                _autoTestService.TestPhi(AddressOf PhiAutoTestProgress)
            End If
            ' Reached only when every selected test has returned without throwing.
            MsgBox(My.Resources.Messages.Alert_Autotesttermine, MsgBoxStyle.Information)

            _nombreIteration += 1
            TestEnd = DateTime.Now
            _nombreIteration = 0


        Catch ex As InterruptedException
            log.ErrorFormat("OnDemarrerTestClicked: {0}", ex.Message)
            MsgBox(My.Resources.Messages.Alert_Operationinterrompue, MsgBoxStyle.Exclamation)
        Catch ex As Exception
            log.ErrorFormat("OnDemarrerTestClicked: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' Runs on success, on interruption and on error, so the strip, the quit button and
            ' surveillance are always restored.
            TeardownAction()
        End Try
    End Sub

    Private Sub OnStopTestClicked(sender As System.Object, e As System.EventArgs)
        ' This handler can run while a test is still in progress only because the callbacks call
        ' DoEvents.
        _stopping = True
        TestEnd = DateTime.Now
        _nombreIteration = 0
    End Sub

    ''' <summary>
    ''' The Boolean result carries the stop request back to the running service call.
    ''' </summary>
    Private Function RailAutoTestProgress(ByVal min As Integer, ByVal max As Integer, ByVal value As Integer) As Boolean
        _buttons.RailProgress(min, max, value)

        For Each control As UserControlAutoTest In _userControlAutoTest
            control.InitPositionsRail()
            ' Pumping messages here keeps the form repainting and lets the stop button's click be
            ' handled while the test runs on the UI thread.
            System.Windows.Forms.Application.DoEvents()
        Next

        Return _stopping
    End Function

    Private Function TetaAutoTestProgress(ByVal min As Integer, ByVal max As Integer, ByVal value As Integer) As Boolean
        _buttons.TiltProgress(min, max, value)

        For Each control As UserControlAutoTest In _userControlAutoTest
            control.InitPositionsTeta()
            System.Windows.Forms.Application.DoEvents()
        Next

        Return _stopping
    End Function

    Private Function PhiAutoTestProgress(ByVal min As Integer, ByVal max As Integer, ByVal value As Integer) As Boolean
        _buttons.RotationProgress(min, max, value)

        For Each control As UserControlAutoTest In _userControlAutoTest
            control.InitPositionsPhi()
            System.Windows.Forms.Application.DoEvents()
        Next
        Return _stopping
    End Function

    ''' <summary>
    ''' Surveillance is stopped and the quit button is disabled before any test starts, and the stop
    ''' flag is cleared from any earlier run.
    ''' </summary>
    Public Sub SetupAction()
        Form01_appli.SurveillanceStop()
        _buttons.SetupDemarrer()
        B_Quitter.Enabled = False
        _stopping = False
    End Sub

    ''' <summary>
    ''' Reverses SetupAction, restarting surveillance last.
    ''' </summary>
    Public Sub TeardownAction()
        _buttons.TeardownDemarrer()
        B_Quitter.Enabled = True
        _stopping = False
        Form01_appli.SurveillanceStart()
    End Sub

    Private Sub OnDemarrerTestContinuClicked(sender As System.Object, e As System.EventArgs)
        Try

            TestStart = DateTime.Now

            ' All three tests run on every pass whatever the check boxes show, and the loop
            ' repeats until _stopping is True when the condition is checked.
            While Not _stopping
                ' On incrémente le nombre d'itération avant de lancer le test 
                _nombreIteration += 1

                ' SetupAction clears _stopping at the start of each pass, so the loop condition
                ' only sees a stop that was requested during that pass's tests.
                SetupAction()
                _autoTestService.TestRail(AddressOf RailAutoTestProgress)
                _autoTestService.TestTeta(AddressOf TetaAutoTestProgress)
                _autoTestService.TestPhi(AddressOf PhiAutoTestProgress)

            End While
            TestEnd = DateTime.Now


            _nombreIteration = 0

        Catch ex As InterruptedException
            log.ErrorFormat("OnDemarrerTestClicked: {0}", ex.Message)
            MsgBox(My.Resources.Messages.Alert_Operationinterrompue, MsgBoxStyle.Exclamation)
        Catch ex As Exception
            log.ErrorFormat("OnDemarrerTestClicked: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            TeardownAction()
        End Try
    End Sub


End Class
