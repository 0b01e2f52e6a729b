/*
 * Exception carrying a list of movement messages; its Message joins them one per line, so an empty
 * list gives an empty message.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WelviMex
{
    public class DeplacementException : Exception
    {
        public DeplacementException(IList<string> messages)
        {
            Messages = messages;
        }
        public IList<string> Messages { get; private set; }

        public override string Message
        {
            get
            {
                return string.Join(Environment.NewLine, Messages);
            }
        }
    }
}
