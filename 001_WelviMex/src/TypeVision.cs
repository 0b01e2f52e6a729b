namespace WelviMex
{
    /// <summary>
    /// Output bit of the reflectometer, cleared with both diodes when the colour changes.
    /// </summary>
    public enum TypeVision
    {
        Reflectometre = 8,
    }
}
