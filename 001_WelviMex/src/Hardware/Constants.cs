namespace WelviMex.Hardware
{
	/// <summary>
	/// The motor axes of a head: the rail, then the two rotation axes.
	/// </summary>
	public enum TypeMoteurEnum { RailX, Teta, Phi}
	/// <summary>
	/// The states of a head, ordered from recovering after being pulled off, through error and
	/// offline, to active.
	/// </summary>
	public enum StatutTeteEnum
	{
		Recovering, // La tete a eté arrachée et remise en marche, mais le dsipositif attend de remettre la tete à zero
		InError, // La tete a eté arrachée, pas de remontée des contrôleurs possibles 
		Offline,// Tete à l'arrêt - l'utilisateur ne peut l'utiliser qu'en lancant une initialisation
		Online, // Prise en compte active de la tete par le systeme Laser
	}
	/// <summary>
	/// Raised with the head whose status has changed.
	/// </summary>
	public delegate void StatutTeteChangeEventHandler(ILaserHead head);

}
