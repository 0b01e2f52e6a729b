''' <summary>
''' Forwards start and stop button clicks to the hosting form as events, catching and reporting any
''' exception those handlers throw, and shows calibration progress on a progress bar. The Setup and
''' Teardown methods switch which buttons are enabled for each phase.
''' </summary>
Public Class UserControlCalibrationAutomatiqueButtons

    '
    ' Logging Utility
    '
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger("UserControlCalibrationAutomatiqueButtons")

    Public Event DemarrerClicked(sender As Object, e As System.EventArgs)

    Public Event StopDemarrerClicked(sender As Object, e As System.EventArgs)

    ''' <summary>
    ''' Setting the range before the value matters, because a progress bar rejects a value outside
    ''' its current range; for example, (0, 0, 0) empties the bar.
    ''' </summary>
    Public Sub CalibrationProgress(processMin As Integer, processMax As Integer, processValue As Integer)
        PB_Calibration.Minimum = processMin
        PB_Calibration.Maximum = processMax
        PB_Calibration.Value = processValue
    End Sub

    Private Sub B_Demarrer_Click(sender As Object, e As EventArgs) Handles B_Demarrer.Click
        Try
            ' Subscribers run synchronously inside RaiseEvent, so their exceptions are caught
            ' here, logged and shown instead of escaping the click.
            RaiseEvent DemarrerClicked(sender, e)
        Catch ex As Exception
            log.ErrorFormat("B_Demarrer_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Private Sub B_ArretCalibration_Click(sender As Object, e As EventArgs) Handles B_ArretCalibration.Click
        Try
            RaiseEvent StopDemarrerClicked(sender, e)
        Catch ex As Exception
            log.ErrorFormat("B_ArretCalibration_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
    End Sub

    Public Sub SetupScanner()
        ' Both buttons stay disabled while the scanner is being set up, and the bar is reset.
        B_ArretCalibration.Enabled = False
        B_Demarrer.Enabled = False
        CalibrationProgress(0, 0, 0)
    End Sub

    Public Sub TeardownScanner()
        B_ArretCalibration.Enabled = False
        B_Demarrer.Enabled = True
    End Sub

    Public Sub SetupDemarrer()
        ' During a run, only stopping is possible.
        B_ArretCalibration.Enabled = True
        B_Demarrer.Enabled = False
        CalibrationProgress(0, 0, 0)
    End Sub

    Public Sub TeardownDemarrer()
        B_ArretCalibration.Enabled = False
        B_Demarrer.Enabled = True
    End Sub
End Class
