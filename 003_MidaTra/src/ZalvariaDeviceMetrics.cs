namespace MidaTra
{
    /// <summary>
    /// Ping counts since the device was created, and the error rate and delays (ms) of the last
    /// pings.
    /// </summary>
    public class ZalvariaDeviceMetrics
    {
        public long TotalPingCount { get; set; }
        public long TotalPingErrorCount { get; set; }
        public double LivePingErrorRate { get; set; }
        public double LivePingDelayAvg { get; set; }
        public double LivePingDelayMin { get; set; }
        public double LivePingDelayMax { get; set; }
    }
}
