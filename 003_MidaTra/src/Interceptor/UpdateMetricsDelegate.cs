/*
 * Callback receiving a start time, an end time and whether the call succeeded.
 */
using System;

namespace MidaTra.Interceptor
{
    public delegate void UpdateMetricsDelegate(DateTime startTime,
        DateTime endTime,
        bool isOk);
}
