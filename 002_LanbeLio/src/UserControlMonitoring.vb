' Shows the ping statistics of one laser head. FillMetrics has the head passed to the constructor
' fill a metrics object that the control keeps for its lifetime. It then copies the counters and
' live figures from that object into labels, using invariant-culture formatting.
Imports System.Globalization
Imports WelviMex.Hardware
Imports log4net
Imports MidaTra

Public Class UserControlMonitoring
    Private _laserHeadSelected As ILaserHead
    Dim metrics As New ZalvariaDeviceMetrics()
    Private Shared log As ILog = LogManager.GetLogger(GetType(UserControlMonitoring))

    Public Sub New(ByVal laserHead As ILaserHead)
        InitializeComponent()
        Me._laserHeadSelected = laserHead
    End Sub

    Public Property LaserHeadSelect As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(ByVal value As ILaserHead)

        End Set
    End Property

    Public Sub FillMetrics()
        ' The head writes its current figures into the shared metrics object, so the labels below
        ' reflect only what this call just filled in.
        Me._laserHeadSelected.FillMetrics(Me.metrics)

        Me.L_TotalCountValue.Text = Me.metrics.TotalPingCount.ToString(CultureInfo.InvariantCulture)
        Me.L_TotalErrorsValue.Text = Me.metrics.TotalPingErrorCount.ToString(CultureInfo.InvariantCulture)

        ' The "%" in the format multiplies by 100, so a rate of 0.1234 is shown as "12.34 %". The
        ' delay formats append " ms" as literal text, so 12.5 becomes "12.5 ms".
        Me.L_LiveErrorRateValue.Text = Me.metrics.LivePingErrorRate.ToString("0.## %", CultureInfo.InvariantCulture)
        Me.L_LiveAvgDelayValue.Text = Me.metrics.LivePingDelayAvg.ToString("0.## ms", CultureInfo.InvariantCulture)
        Me.L_LiveMinDelayValue.Text = Me.metrics.LivePingDelayMin.ToString("0.## ms", CultureInfo.InvariantCulture)
        Me.L_LiveMaxDelayValue.Text = Me.metrics.LivePingDelayMax.ToString("0.## ms", CultureInfo.InvariantCulture)
    End Sub
End Class
