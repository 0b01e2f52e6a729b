/*
 * Exception type with no members of its own; callers tell it apart by type.
 */
using System;

namespace WelviMex
{
    public class InterruptedException : System.Exception
    {
    }
}
