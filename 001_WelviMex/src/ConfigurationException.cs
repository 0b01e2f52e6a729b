/*
 * Exception type for configuration errors that carries a message and, optionally, the inner
 * exception that caused it.
 */
using System;

namespace WelviMex
{
    public class ConfigurationException : Exception
    {
        public ConfigurationException(string message, Exception innerException) : base(message, innerException)
        {
        }

        public ConfigurationException(string message) : base(message)
        {
        }
    }
}
