' A user control that passes clicks on its start, continuous-start and stop buttons to its host as
' events, and shows rail, tilt and rotation progress on three progress bars. Both start buttons
' clear the bars before raising their event. Exceptions thrown by the host's handlers are logged
' and shown in a message box. SetupDemarrer leaves only the stop button enabled, and
' TeardownDemarrer switches that back.
Imports log4net

Public Class UserControlAutoTestButtons

    Private ReadOnly log As ILog = LogManager.GetLogger("UserControlAutoTestButtons")
    Public Event DemarrerTestClicked(sender As Object, e As EventArgs)
    Public Event DemarrerTestContinuClicked(sender As Object, e As EventArgs)
    Public Event StopTestClicked(sender As Object, e As EventArgs)

    Private Sub UserControlAutoTestButtons_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Minimum and Maximum are set before Value, so Value is checked against the new range.
    ''' processValue must lie between processMin and processMax, or ProgressBar throws. For example,
    ''' (0, 200, 50) fills a quarter of the bar.
    ''' </summary>
    Public Sub RailProgress(processMin As System.Int32, processMax As System.Int32, processValue As System.Int32)
        PB_Rail.Minimum = processMin
        PB_Rail.Maximum = processMax
        PB_Rail.Value = processValue

    End Sub

    Public Sub TiltProgress(processMin As System.Int32, processMax As System.Int32, processValue As System.Int32)
        PB_Tilt.Minimum = processMin
        PB_Tilt.Maximum = processMax
        PB_Tilt.Value = processValue

    End Sub

    Public Sub RotationProgress(processMin As System.Int32, processMax As System.Int32, processValue As System.Int32)
        PB_Rotation.Minimum = processMin
        PB_Rotation.Maximum = processMax
        PB_Rotation.Value = processValue

    End Sub
    Private Sub B_DemarrerTest_Click(sender As Object, e As EventArgs) Handles B_DemarrerTest.Click
        Try
            Me.clearProgressBar()
            ' Host handlers run synchronously inside this Try, so their exceptions reach the Catch
            ' below.
            RaiseEvent DemarrerTestClicked(sender, e)
        Catch ex As Exception
            log.ErrorFormat("B_DemarrerTest_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub B_ArreterTest_Click(sender As Object, e As EventArgs) Handles B_ArreterTest.Click
        Try
            RaiseEvent StopTestClicked(sender, e)
        Catch ex As Exception
            log.ErrorFormat("B_ArreterTest_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stops a second run from being started while one is in progress.
    ''' </summary>
    Public Sub SetupDemarrer()

        B_ArreterTest.Enabled = True
        B_DemarrerTest.Enabled = False
        btn_testContinu.Enabled = False

    End Sub

    Public Sub TeardownDemarrer()

        B_ArreterTest.Enabled = False
        B_DemarrerTest.Enabled = True
        btn_testContinu.Enabled = True

    End Sub

    Private Sub btn_testContinu_Click(sender As Object, e As EventArgs) Handles btn_testContinu.Click
        Try
            Me.clearProgressBar()
            RaiseEvent DemarrerTestContinuClicked(sender, e)
        Catch ex As Exception
            log.ErrorFormat("B_DemarrerTest_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)

        End Try
    End Sub

    ''' <summary>
    ''' Setting Value to 0 needs each bar's Minimum to be 0 or less. A progress call with a positive
    ''' minimum would make this throw.
    ''' </summary>
    Public Sub clearProgressBar()
        PB_Rail.Value = 0
        PB_Tilt.Value = 0
        PB_Rotation.Value = 0
    End Sub
End Class
