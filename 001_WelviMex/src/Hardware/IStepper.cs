using ATBLib;
namespace WelviMex.Hardware
{
	/// <summary>
	/// Steps are absolute in GoTo and GoToNoWait and relative in the Relative variants. A vel of 0
	/// is the default speed.
	/// </summary>
	public interface IStepper
	{
		/// <summary>
		/// Déplace le moteur en mode motorisé 
		/// Positionne la consigne est attend l'arrivée en position
		/// </summary>
		/// <param name="steps">Position en pas à atteindre</param>
		/// <param name="vel">Vitesse dédiée au déplacement</param>
		/// <returns>true s'il n'y a pas d'erreur de communication avec la carte d'asservissement</returns>
		bool GoTo(int steps, short vel = 0);
		/// <summary>
		/// Déplace le moteur en mode motorisé 
		/// Positionne la consigne et revient immédiatement
		/// </summary>
		/// <param name="steps">Position en pas</param>
		/// <param name="vel">Vitesse du mouvement</param>
		/// <returns>true s'il n'y a pas d'erreur de communication avec la carte d'asservissement</returns>
		bool GoToNoWait(int steps, short vel = 0);

		/// <summary>
		/// Déplace le moteur en mode motorisé 
		/// Positionne la consigne est attend l'arrivée en position
		/// </summary>
		/// <param name="steps">Position relative en pas</param>
		/// <param name="vel">Vitesse dédiée au déplacement</param>
		/// <returns>true s'il n'y a pas d'erreur de communication avec la carte d'asservissement</returns>
		bool GoToRelative(int steps, short vel = 0);
		/// <summary>
		/// Déplace le moteur en mode motorisé 
		/// Positionne la consigne et revient immédiatement
		/// </summary>
		/// <param name="steps">Position en pas</param>
		/// <param name="vel">Vitesse du mouvement</param>
		/// <returns>true s'il n'y a pas d'erreur de communication avec la carte d'asservissement</returns>
		bool GoToNoWaitRelative(int steps, short vel = 0);

		/// <summary>
		/// Attend la fin d'un mouvement
		/// </summary>
		void WaitDone(WaitingCallbackDelegate callback = null);

		/// <summary>
		/// Simule un contact IHM avec la carte
		/// Ce contact permet de rafraichir la borne du pas relatif
		/// </summary>
		void ReadDevice();

		int ReadPosition();
		/// <summary>
		/// The middle of the stepper's range, in steps.
		/// </summary>
		int MiddleOfRange { get; }
		SDRVMode Mode { get; }
		/// <summary>
		/// Tell whether step position r falls outside the negative or positive end of the range.
		/// </summary>
		bool IsOutOfNegativeRange(int r);
		bool IsOutOfPositiveRange(int r);


		/// <summary>
		/// Arrete l'asservissement de position
		/// </summary>
		void Stop();

		/// <summary>
		/// Vérifie que la carte est disponible
		/// </summary>
		/// <returns></returns>
		bool Ping();
	}
}
