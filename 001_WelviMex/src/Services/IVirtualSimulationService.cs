/*
 * Drives the positions of a treatment session: the current RtPlan session, its patient, and two
 * position lists, one to treat and one already treated. Positioning runs automatically,
 * semi-automatically with next and previous steps, or manually from one position. Each mode
 * reports to the caller through the delegates it is given for button display, journal text, page
 * refresh, tree-node colouring and the displacement obtained.
 */
using System.Collections.Generic;
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.TPS;

namespace WelviMex.Services
{
	public interface IVirtualSimulationService
	{
		RtPlan SeanceCourante { get; set; }

		Patient PatientCourant { get; }
		IList<Position> ListePointATraiter { get; set; }
		IList<Position> ListePointTraiter { get; set; }
		/// <summary>
		/// The automatic mode takes an int attente and is ended by StopPositionAutomatique, which
		/// takes no arguments.
		/// </summary>
		void StartPositionAutomatique(int attente, AfficheBoutonDelegate displayButon, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, ColorTreeNodeForPositionDelegate colorTreeNodeForPosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu);
		void StopPositionAutomatique();
		/// <summary>
		/// The semi-automatic start, next and previous calls share one parameter list, including
		/// the typePosition string and the extra semi-automatic button-panel delegate.
		/// </summary>
		void StartPositionSemiAuto(AfficheBoutonDelegate displayButon, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNodeForPosition, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu);
		void NextPositionSemiAutomatique(AfficheBoutonDelegate displayButon, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNodeForPosition, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu);
		void PreviousPositionSemiAutomatique(AfficheBoutonDelegate displayButon, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNodeForPosition, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu);
		void StartPositionManuelle(Position positionCourante, AfficheBoutonDelegate displayButon, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu);
	}
}
