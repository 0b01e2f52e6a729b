/*
 * Exception type for calibration errors that carries a message and, optionally, the inner
 * exception that caused it.
 */
using System;

namespace WelviMex
{
    public class CalibrationException : Exception
    {
        public CalibrationException(string message)
            : base(message)
        {
        }

        public CalibrationException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
