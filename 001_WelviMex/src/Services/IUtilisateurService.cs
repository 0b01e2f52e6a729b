/*
 * Manages user accounts: it adds, modifies (keyed by the old username), fetches, lists and deletes
 * users, checks a username and password, and sets or queries the current user and super-user
 * status.
 */
using System.Collections.Generic;
using WelviMex.BObjects;

namespace WelviMex.Services
{
	public interface IUtilisateurService
	{
		SystemUser CurrentUser { get; }
		bool UserAdd(string nom, string prenom, string password, string username, string idProfil);
		bool UserCheck(string username, string password);

		bool isSuperUser();
		bool UserModify(string oldusername, string nom, string prenom, string password, string username, string idProfil);
		SystemUser UserGet(string username);
		void SetCurrentUser(string username);
		IList<SystemUser> UsersListGet();
		bool UserDelete(string username);
	}
}
