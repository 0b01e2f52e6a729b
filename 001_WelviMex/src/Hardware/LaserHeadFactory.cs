using System;

namespace WelviMex.Hardware
{
    using Impl;

    /// <summary>
    /// Factory des classes Head* en fonction de l'index
    /// </summary>
    internal static class LaserHeadFactory
    {
        /// <summary>
        /// Index 0 is empty so that the array index equals the bus id. These labels are read once,
        /// at type initialization, so a later Messages.Culture change does not reach them.
        /// </summary>
        private static readonly string[] HitTag   = { string.Empty, Properties.Messages.TagSys_Etalonneur, Properties.Messages.TagSys_Sag, Properties.Messages.TagSys_TraGau, Properties.Messages.TagSys_TraDro, Properties.Messages.TagSys_FroGau, Properties.Messages.TagSys_FroDro, Properties.Messages.TagSys_Tib };
        private static readonly string[] HitmTag  = { string.Empty, Properties.Messages.TagSysM_Etalonneur, Properties.Messages.TagSysM_Sag, Properties.Messages.TagSysM_LatGauV, Properties.Messages.TagSysM_LatDroV, Properties.Messages.TagSysM_LatGauH, Properties.Messages.TagSysM_LatDroH, Properties.Messages.TagSysM_Tib, Properties.Messages.TagSysM_PlafonnierV, Properties.Messages.TagSysM_PlafonnierH };

        /// <summary>
        /// Mapping ID données par carte => index tilt
        /// </summary>
        /// <param name="id">ID données par la carte</param>
        /// <returns>index tilt</returns>
        private static int MapTilt(int id)
        {
            // Worked values: id 0 to 7 gives even tilt 16 to 30, for example id 2 gives 20. Ids 8
            // and 9 give 12 and 14. From id 10 on, the result is odd, for example id 10 gives 17.
            if (id < 8) return (id * 2 + 16);
            if (id < 10) return (id * 2 - 4);
            return (id * 2 - 3);
        }

        /// <summary>
        /// Mapping ID données par carte => index rot
        /// </summary>
        /// <param name="id">ID données par la carte</param>
        /// <returns>index rot</returns>
        private static int MapRot(int id) => id == 11 ? 1 : MapTilt(id) + 1;

        /// <summary>
        /// Creation automatique du bon type en fonction de l'index et du type
        /// </summary>
        /// <param name="id">Index</param>
        /// <param name="type">Type de tête</param>
        /// <returns>Instance de classe fille</returns>
        public static ILaserHead CreateInstance(int id, string type)
        {
            // An unknown type throws here, before any head is built. Ids past the array get a
            // generated label instead, but a negative id throws IndexOutOfRangeException.
            var tag = type switch
            {
                "E" => HitTag[1],
                "E950" => HitTag[1],
                "X.V2" => id < HitTag.Length ? HitTag[id] : $"HIT({id})",
                "X.950IRM" => id < HitTag.Length ? HitTag[id] : $"HIT+({id})",
                "XM" => id < HitmTag.Length ? HitmTag[id] : $"HITM({id})",
                _ => throw new ArgumentException(string.Format(Properties.Messages.Exception_TypTetNonSup,type))
            };

            // The E and E950 heads ignore id and always use bus, tilt and rotation index 1. Only
            // the X and XM types go through the mapping.
            return type switch
            {
                "E" => new HeadE(1, 1, 1, tag),
                "E950" => new HeadE950(1, 1, 1, tag),
                "X.V2" => new HeadX2(id, MapTilt(id), MapRot(id), tag),
                "X.950IRM" => new HeadX950(id, MapTilt(id), MapRot(id), tag),
                "XM" => new HeadXM(id, MapTilt(id), MapRot(id), tag),
                _ => throw new ArgumentException(string.Format(Properties.Messages.Exception_TypTetNonSup, type))
            };
        }
    }
}
