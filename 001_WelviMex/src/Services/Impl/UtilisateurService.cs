/*
 * Keeps the application's user accounts in an in-memory list that is loaded from an encrypted
 * credentials file and written back in full after every add, delete or modify. The constructor
 * reads the main file and falls back to the backup copy if that read fails. Each successful write
 * copies the main file over the backup. A failed write restores the main file from the backup and
 * returns false, so the calling method undoes its change to the list. A maintenance account is
 * recognised by a fixed name and a configured password, and it is never stored in the list or the
 * file.
 */
using WelviMex.BObjects;
using WelviMex.Properties;
using log4net;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace WelviMex.Services.Impl
{
    internal class UtilisateurService : IUtilisateurService
    {
        #region  Init

        /// <summary>
        /// Matched exactly, without trimming, in UserCheck and UserGet. Because UserGet always
        /// returns an object for this name, UserAdd treats it as an existing user.
        /// </summary>
        private const string SUPERUSER = "maintuser";
        // The maintenance password is the setting maintenancePassword; without it, the built-in one.
        private static readonly string SUPERPASS = ConfigurationManager.AppSettings["maintenancePassword"] ?? "SUPERPASS_PLACEHOLDER";
        /// <summary>
        /// Passphrase for key derivation, shared by writeCredFile and readCredFile. Both must
        /// derive the same key and IV or the file no longer decrypts.
        /// </summary>
        private const string passWord = "CRED_KEY_PLACEHOLDER";
        /// <summary>
        /// Relative paths resolve against the process's current directory. The backup is
        /// overwritten after each successful save.
        /// </summary>
        private const string credFile = "Config/Lasers.cred";
        private const string credBackup = "Config/Backup/Lasers.cred";
        private const string backupDir = "Config/Backup";
        /// <summary>
        /// Stays null until SetCurrentUser runs, and becomes null again if that call gets an
        /// unknown name.
        /// </summary>
        public SystemUser CurrentUser { get; private set ; }
        private readonly ILog log = LogManager.GetLogger(typeof(UtilisateurService));
        /// <summary>
        /// Holds exactly what writeCredFile serialises, in the same order, so every change must be
        /// made here before saving.
        /// </summary>
        private IList<SystemUser> systemUsers = new List<SystemUser>();


        public UtilisateurService()
        {
            System.IO.Directory.CreateDirectory(backupDir);

            // readCredFile returns false for a missing file, a decryption failure or a malformed
            // line. The result of the second read is ignored, so if it also fails the service
            // starts with no users, or with the lines read before the failing one.
            if (!readCredFile(credFile))
            {
                log.Warn("Using backup cred file");
                readCredFile(credBackup);
            }

        }

        #endregion

        public IList<SystemUser> UsersListGet()
        {
           // Returns the field itself rather than a copy, so changes a caller makes are included
           // in the next save.
           return systemUsers;
        }

        public bool UserCheck(string username, string password)
        {
            // The maintenance login is checked first. For other users the name and password are
            // compared exactly and the stored name is not trimmed, unlike in UserGet. An unknown
            // name yields null, which ?? false turns into a refused login.
            if (username == SUPERUSER && password == SUPERPASS)
            {
                log.Info("Login by SUPERUSER");
                return true;
            }
            else if (systemUsers.FirstOrDefault(s => s.Username == username)?.Password.Equals(password) ?? false)
            {
                log.Info($"Login by {username} successful");
                return true;
            }

            return false;
        }


        public bool isSuperUser()
        {
            // Requires SetCurrentUser to have set a non-null user first.
            return (CurrentUser.Username == SUPERUSER);
        }

        public SystemUser UserGet(string username)
        {
            SystemUser su;
            // The maintenance account gets a fresh object with profile MAINTENANCE on every call.
            // Other names are trimmed on both sides before comparing, and null is returned when
            // nothing matches.
            if (username == SUPERUSER)
            {
                su = new SystemUser()
                {
                    Username = SUPERUSER,
                    Nom = SUPERUSER,
                    IdProfil = "MAINTENANCE"
                };
            }
            else
            {
                su = systemUsers.FirstOrDefault(s => s.Username.Trim() == username.Trim());
            }
            return su;
        }

        public void SetCurrentUser(string username)
        {
            CurrentUser = UserGet(username);

        }

        /// <summary>
        /// Throws on a semicolon or an existing name. Returns false only when saving fails, in
        /// which case the new user is removed again. Name, first name and username are trimmed, but
        /// the password is kept exactly as given.
        /// </summary>
        public bool UserAdd(string nom, string prenom, string password, string username, string idProfil)
        {
            // Semicolons separate the fields of a stored line, so they are refused in login data
            // and replaced by underscores in names. For example, a surname "Doe;Jr" is saved as
            // "Doe_Jr".
            if (password.Contains(';') || username.Contains(';'))
                throw new Exception(Messages.Erreur_NoSemicolon);

            bool ok = false;
            // The lookup is trimmed, so " bob " collides with an existing "bob".
            SystemUser su = UserGet(username.Trim());
            if (su == null)
            {
                su = new SystemUser()
                {
                    Nom = nom.Trim().Replace(';', '_'),
                    Prenom = prenom.Trim().Replace(';', '_'),
                    Password = password,
                    Username = username.Trim(),
                    IdProfil = idProfil
                };

                systemUsers.Add(su);
                if (writeCredFile() == false)
                    systemUsers.Remove(su);
                else
                    ok = true;
            }
            else
            {
                throw new Exception(Messages.Erreur_UtilisateurExistant);
            }

            return ok;
        }

        /// <summary>
        /// Returns false for an unknown name. If saving fails, the user is appended back at the end
        /// of the list, so its position in the file can change.
        /// </summary>
        public bool UserDelete(string username)
        {
            bool ok = false;
            SystemUser su = UserGet(username.Trim());
            if (su == null)
                return false;

            systemUsers.Remove(su);
            if (writeCredFile() == false)
                systemUsers.Add(su);
            else
                ok = true;

            return ok;
        }

        /// <summary>
        /// The old name is matched exactly and untrimmed. An unknown old name returns false before
        /// any validation.
        /// </summary>
        public bool UserModify(string oldusername, string nom, string prenom, string password, string username, string idProfil)
        {
            bool ok = false;
            SystemUser su = systemUsers.FirstOrDefault(s => s.Username == oldusername) ;
            if (su != null)
            {
                if (password.Contains(';') || username.Contains(';'))
                    throw new Exception(Messages.Erreur_NoSemicolon);
                SystemUser other = UserGet(username.Trim());
                // Compared by reference, so keeping one's own name is allowed. Renaming to the
                // maintenance name throws, because UserGet returns a new object that is never su.
                if (other != null && other != su)
                    throw new Exception(Messages.Erreur_UtilisateurExistant);

                // Built before any field changes. Its values are copied back field by field if the
                // save fails, which keeps the list consistent with the file.
                SystemUser backup = new SystemUser(su);

                su.Nom = nom.Trim().Replace(';', '_');
                su.Prenom = prenom.Trim().Replace(';', '_');
                su.Password = password;
                su.Username = username.Trim();
                su.IdProfil = idProfil;
                if (writeCredFile() == false)
                {
                    su.Nom = backup.Nom;
                    su.Prenom = backup.Prenom;
                    su.Password = backup.Password;
                    su.Username = backup.Username;
                    su.IdProfil = backup.IdProfil;
                }
                else
                    ok = true;
            }
            return ok;
        }


        /// <summary>
        /// Rewrites the whole file from the list. Each user becomes
        /// "Username;Password;Nom;Prenom;IdProfil" plus CRLF, encoded as UTF-16LE. For example,
        /// "bob;pw;Doe;John;ADMIN\r\n" has 23 characters and gives 46 bytes before encryption.
        /// </summary>
        private bool writeCredFile()
        {
            bool ok = true;
            System.IO.Directory.CreateDirectory(backupDir);


            PasswordDeriveBytes pdb = new PasswordDeriveBytes(passWord, Encoding.ASCII.GetBytes("SALT_PLACEHOLDER"));
            Rijndael rij = Rijndael.Create();
            // Key and IV come consecutively from the same derived byte stream: 32 bytes, then the
            // next 16. readCredFile must take them in the same order.
            rij.Key = pdb.GetBytes(32);
            rij.IV = pdb.GetBytes(16);

            try
            {
                
                // FileMode.Create truncates any existing file. FlushFinalBlock writes the padded
                // last block.
                using (var fileStream = new FileStream(credFile, FileMode.Create, FileAccess.Write))
                {
                    using (CryptoStream cryptoStream = new CryptoStream(fileStream, rij.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        foreach (var su in systemUsers)
                        {
                            string line = $"{su.Username};{su.Password};{su.Nom};{su.Prenom};{su.IdProfil}\r\n";
                            byte[] info = Encoding.Unicode.GetBytes(line.ToCharArray());
                            cryptoStream.Write(info, 0, info.Length);
                        }
                        cryptoStream.FlushFinalBlock();
                    }
                }
                
                // The backup is refreshed only after the main file has been written and closed.
                // File.Copy does not overwrite, so the old backup is deleted first.
                System.IO.File.Delete(credBackup);
                System.IO.File.Copy(credFile, credBackup);
            }
            catch (Exception e)
            {
                ok = false;
                // Reverts the main file to the last successful save, shows the error in a message
                // box and returns false.
                if (System.IO.File.Exists(credBackup))
                {
                    System.IO.File.Delete(credFile);
                    System.IO.File.Copy(credBackup, credFile);
                }
                System.Windows.Forms.MessageBox.Show(e.Message, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly);
                log.Error(e);
            }

            return ok;
        }
        
        /// <summary>
        /// Decrypts the whole file into memory and parses it line by line. Any exception is logged,
        /// and the method then returns false.
        /// </summary>
        private bool readCredFile(string fpath)
        {
            bool ok = false;
            try
            {
                byte[] buff = System.IO.File.ReadAllBytes(fpath);
                PasswordDeriveBytes pdb = new PasswordDeriveBytes(passWord, Encoding.ASCII.GetBytes("SALT_PLACEHOLDER"));
                Rijndael rij = Rijndael.Create();
                rij.Key = pdb.GetBytes(32);
                rij.IV = pdb.GetBytes(16);
                using (MemoryStream memoryStream = new MemoryStream())
                {
                    // In write mode the decrypted bytes land in memoryStream. FlushFinalBlock
                    // throws on a wrong key or corrupt data before the list is cleared, so in that
                    // case the list stays untouched.
                    using (CryptoStream cryptoStream = new CryptoStream(memoryStream, rij.CreateDecryptor(), CryptoStreamMode.Write))
                    {
                        using (StreamReader reader = new StreamReader(memoryStream, Encoding.Unicode))
                        {
                            cryptoStream.Write(buff, 0, buff.Length);
                            cryptoStream.FlushFinalBlock();
                            
                            // Once the file decrypts, its users replace any that a failed read of the other file left.
                            systemUsers.Clear();
                            // Writing left the position at the end, so the reader would otherwise
                            // see nothing.
                            memoryStream.Position = 0;
                            string s;
                            while ((s = reader.ReadLine()) != null)
                            {
                                var l = s.Split(';');
                                // Exactly five fields are required. An empty line splits into one
                                // field and also throws.
                                if (l.Length == 5)
                                {
                                    var su = new SystemUser()
                                    {
                                        Username = l[0],
                                        Password = l[1],
                                        Nom = l[2],
                                        Prenom = l[3],
                                        IdProfil = l[4]
                                    };
                                    systemUsers.Add(su);
                                }
                                else
                                {
                                    // The users added before this line stay in the list while ok
                                    // remains false.
                                    throw new Exception(fpath + " contains a csv line that cannot be parsed (" + l.Length + " fields)");
                                }
                                    
                            }

                            ok = true;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                log.Error(e);
            }

            return ok;
        }
    }
}
