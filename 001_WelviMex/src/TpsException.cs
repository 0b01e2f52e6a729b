/*
 * Exception type for TPS errors that carries a message and, optionally, the inner exception that
 * caused it.
 */
using System;

namespace WelviMex
{
    public class TpsException : Exception
    {
        public TpsException(string message)
            : base(message)
        {
        }

        public TpsException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
