namespace WelviMex.Hardware
{
	/// <summary>
	/// A sensor with several channels; every channel index runs from 0 to CellChannels.Length - 1.
	/// </summary>
	public interface ISmartSensor
	{
		int[] CellChannels { get; }

		/// <summary>
		/// indique si le résultat de l'acquisition est valide pour le canal n
		/// </summary>
		/// <param name="n"></param>
		/// <returns></returns>
		bool valid(int n);
		/// <summary>
		/// Résultat numérique (entier) du capteur à la valeur du canal 'n'
		/// 'n' est le numéro de canal de 0 à CellChannels.Length-1
		/// </summary>
		/// <param name="n"></param>
		/// <returns></returns>
		int value(int n);
		/// <summary>
		/// Résultat convertit en double
		/// Exemple: si on prend pour convention que la consigne laser est en degre, ce champs sera en degré
		/// Le nombre de décimale est le même pour le double que pour l'entier
		/// </summary>
		/// <param name="n"></param>
		/// <returns></returns>
		double metric(int n);

		/// <summary>
		/// Définie si un canal donné fonctionne correctement sur une plagee donnée
		/// </summary>
		/// <param name="n"></param>
		/// <returns></returns>
		bool InLinearRange(int n);

		/// <summary>
		/// Lance une acquisition avec les paramètres d'acquisition attachés au constructeur
		/// </summary>
		void Acquire();
		/// <summary>
		/// Lance une acqusition avec les paramètres précisés en arguments
		/// </summary>
		/// <param name="samples"></param>
		/// <param name="nbforaverage"></param>
		void Acquire(int samples, int nbforaverage);

		/// <summary>
		/// Sets up the sensor before the first acquisition.
		/// </summary>
		void Setup();
		
	}
}
