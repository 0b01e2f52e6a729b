/*
 * Describes a user account and keeps the current access level in static state. Assigning
 * CurrentUser stores only the level derived from the user's profile, not the user itself.
 */
using System.Collections.Generic;

namespace WelviMex.BObjects
{
    public class SystemUser
    {
        public static string CLINICAL { get; } = @"CLINICAL";
        public static string QA { get; } = @"QA";
        public static string MAINTENANCE { get; } = @"MAINTENANCE";

        private static readonly IDictionary<string, int> StdProfiles = new Dictionary<string, int>
            { { CLINICAL, 0 }, { QA, 1 }, { MAINTENANCE, 2 } };

        public static int CurrentUserLevel { get; private set; }

        public static SystemUser CurrentUser
        {
            set
            {
                // The profile is trimmed and then matched case-sensitively, giving levels from
                // CLINICAL 0 up to MAINTENANCE 2. An unknown profile gets 0, the same as CLINICAL.
                // Both value and its IdProfil must be non-null.
                var profil = value.IdProfil.Trim();
                CurrentUserLevel = StdProfiles.ContainsKey(profil) ? StdProfiles[profil] : 0;
            }
        }

        public string IdProfil { get; set; }
        public string Username { get; set; }
        public string Nom { get; set; }
        public string Prenom { get; set; }
        public string Password { get; set; }

        public SystemUser() { }

        /// <summary>
        /// Copies all five properties, the password included.
        /// </summary>
        public SystemUser(SystemUser u)
        {
            this.Username = u.Username;
            this.Password = u.Password;
            this.Nom = u.Nom;
            this.Prenom = u.Prenom;
            this.IdProfil = u.IdProfil;
        }
    }
}
