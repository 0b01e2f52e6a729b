/*
 * Defines byte codes for laser colour states and two lookup tables between localized colour names
 * and those codes, one table for each direction.
 */
using System.Collections.Generic;

namespace WelviMex
{
    public static class CouleurLaser
    {
        public const byte ROUGE = 4;
        public const byte VERT = 2;
        public const byte MODULATION = 1;
        public const byte ETEINT = 0;

        /// <summary>
        /// Only red, green and off are mapped, so MODULATION has no entry in either table.
        /// </summary>
        public static readonly Dictionary<string, byte> ColorValues = new Dictionary<string, byte> { { Properties.Messages.CouleurLaser_Rou, ROUGE }, { Properties.Messages.CouleurLaser_Ver, VERT }, { Properties.Messages.CouleurLaser_Ete, ETEINT } };
        public static readonly Dictionary<byte, string> ColorNames = new Dictionary<byte, string> { { ROUGE, Properties.Messages.CouleurLaser_Rou }, { VERT, Properties.Messages.CouleurLaser_Ver }, { ETEINT, Properties.Messages.CouleurLaser_Ete } };
    }
}
