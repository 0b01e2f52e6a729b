namespace WelviMex
{
    /// <summary>
    /// Output bits of a head's lasers, with the values of CouleurLaser.
    /// </summary>
    public enum Couleur
    {
        Modulation = CouleurLaser.MODULATION,
        Vert = CouleurLaser.VERT,
        Rouge = CouleurLaser.ROUGE,
        Both = Rouge | Vert,
    }
}
