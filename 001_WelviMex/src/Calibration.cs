/*
 * Holds three integer settings, X, Tilt and Rotation, compared by value. Every instance returns
 * the same hash code, so hash-based collections tell instances apart by Equals alone.
 */
using System;

namespace WelviMex
{
    [Serializable]
    public class Calibration
    {
        public Calibration(int pcX, int pcT, int pcP)
        {
            X = pcX;
            Tilt = pcT;
            Rotation = pcP;
        }
        public Calibration() : this(0, 0, 0) { }

        public int X { get; set; }
        public int Tilt { get; set; }
        public int Rotation { get; set; }
        // gestion de l'egalite
        public override int GetHashCode() { return 1230; }
        public override bool Equals(object obj)
        {
            var temp = obj as Calibration;
            return ((temp != null) && (X == temp.X) && (Tilt == temp.Tilt) && (Rotation == temp.Rotation));
        }
    }
}
