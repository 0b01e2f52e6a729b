using System.Collections.Generic;

namespace WelviMex.BObjects
{
    /// <summary>
    /// A treatment field: a user comment, its TPS id and its positions.
    /// </summary>
    public class Field
    {
        /// <summary>
        /// Description de champ saisie par l'utilisateur
        /// </summary>
        public string Comment { get; set; }

        public string TpsId { get; set; }

        public IList<Position> Positions { get; set; }
    }
}
