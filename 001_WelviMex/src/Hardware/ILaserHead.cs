using ATBLib;
using log4net;
using log4net.Config;
using MathNet.Numerics.Interpolation;
using System.Threading;
using MidaTra;
using WelviMex.Services;
using WelviMex.BObjects;

namespace WelviMex.Hardware
{
	/// <summary>
	/// Représentation commune des interfaces pour une tête CYRAX
	/// On active une tête CYRAX en choissant l'axe d'incidence
	/// On distingue les calibrations rouge et verte
	/// On active la calibration courante (dépendant de l'axe sélectionné)
	/// En permanence, on a les infos suivantes :
	/// IEC61217 : Pour positionner le laser dans un repère connu (axe X)
	/// Machine : Pour positionner le device (axes TILT ET ROT)
	/// Translation : Pour connaître l'orientation réelle des 3 rails de translation
	/// Angles : Pour connaître la position angulaire réelle du repère local
	/// Rotation Plan : Pour le mouvement du repère Machine (axes TILT et ROT)
	/// </summary>
	public interface ILaserHead
	{
		/// <summary>
		/// Translation, Tilt and Rotation are the three steppers of this head; RailAdr, PhiAdr and
		/// TetaAdr give their addresses, in that order.
		/// </summary>
		IStepper Translation { get;  }
		IStepper Tilt { get;  }
		IStepper Rotation { get;  }
		ILinearization AxisLinearization { get;  }
		int RailAdr { get;  }
		int PhiAdr { get; }
		int TetaAdr { get;  }

		/// <summary>
		/// Laser position in the IEC61217 frame, kept within LaserIECPosMin to LaserIECPosMax.
		/// </summary>
		double IECPosLaser { get;  }

		double LaserIECPosMin { get;  }
		double LaserIECPosMax { get; }
		/// <summary>
		/// The X position comes from two sources: the motor steps and the encoder reading.
		/// </summary>
		double XFromMotor { get;  }
		double XFromEncoder { get;  }
		int XFromEncoderRounded { get; }

		double readXMetric();

		/// <summary>
		/// Takes a position in steps, not in the metric unit of XMinMetric and XMaxMetric.
		/// </summary>
		bool IsAtPosition(int pos);
		int TiltFromMotor { get;  }
		int RotationFromMotor { get;  }
		/// <summary>
		/// Step limits per axis; a step target outside XStepsMin to XStepsMax (and likewise for
		/// tilt and rotation) is out of travel.
		/// </summary>
		int XStepsMin { get;  }
		int tiltStepsMin { get;  }
		int rotStepsMin { get;  }
		int RailMaxPasBruts { get; }
		int XStepsMax { get;  }
		int tiltStepsMax { get;  }
		int rotStepsMax { get;  }
		double XMinMetric { get;  }
		double XMaxMetric { get;  }
		AxeEnum IEC61217Axe { get;  }
		bool InvertedX { get; }
		bool HeadToTail { get; }
		bool InvertedTilt { get; }
		/// <summary>
		/// Laser selection bytes; ChangementCouleur and the red and green calibrations depend on
		/// which one is active.
		/// </summary>
		byte LaserActifInitial { get; set; }
		byte LaserActif { get; set; }
		byte LaserUser { get; set; }
		double TranslationScale { get; }
		double XScale { get; }
		double TiltScale { get; }
		double RotationScale { get; }
		int OnlyOneDiode { get; }
		int ExtraData { get; }
		/// <summary>
		/// One calibration per colour; GetCalibrationCourante picks the one matching the selected
		/// axis.
		/// </summary>
		Calibration RedCalibration { get; set; }
		Calibration GreenCalibration { get; set; }
		bool PresenceTete { get; }
		bool OnLine { get; }
		StatutTeteEnum StatutTete { get; set; }
		bool DriverReady { get; set; }
		string TypeTete { get; }
		bool IsCalibrableAuto { get; }
		bool IsMobile { get; }
		void Configure(int idpar, string strpar);
		void CreateSteppers();

		/// <summary>
		/// With noretries set, detection is tried once rather than retried.
		/// </summary>
		bool DetectHeadRail(bool noretries = false);
		void InitSteppersMode();
		void InitAllSteppers();
		/// <summary>
		/// Homing is started here and completed by WaitMechanicalHome, which must follow before
		/// moving to absolute positions.
		/// </summary>
		void StartSearchingMechanicalHome(bool force);
		void WaitMechanicalHome();

		void InitEncoder();
		/// <summary>
		/// warmInit lets a head that is already running be initialised again.
		/// </summary>
		void Initialization(int step, bool warmInit = false);
		/// <summary>
		/// Donne les consignes en pas des axes laser pour atteindre la calibration donnée
		/// </summary>
		void SetAllAxisTargetToCalibration();
		/// <summary>
		/// Déplace le laser (position en XMM et axes COMMON aux consignes de calibration
		/// Attend l'arrêt des moteurs
		/// </summary>
		/// <param name="calibration"></param>
		void GoToCalibration(Calibration calibration, WaitingCallbackDelegate callback = null);
		/// <summary>
		/// Uses the current calibration instead of a given one.
		/// </summary>
		void GoToCalibration(WaitingCallbackDelegate callback = null);

		bool TiltToCalibration();
		bool RotToCalibration();
		/// <summary>
		/// pasRelatifs is a relative step count; check it against GetMinPasRelatifs and
		/// GetMaxPasRelatifs for the same motor.
		/// </summary>
		bool MoveSelectedAxisTo(TypeMoteurEnum typeMoteur, int pasRelatifs, WaitingCallbackDelegate attenteDisponibiliteCallback = null);

		void LaserMoveToOpenLoop(double consigne, WaitingCallbackDelegate attenteDisponibiliteCallback = null);
		void AttenteDisponibilite(TypeMoteurEnum typeMoteur, WaitingCallbackDelegate callback = null);
		void Park();

		/// <summary>
		/// One overload takes steps (int), the other a metric position (double); overload
		/// resolution picks between them by argument type.
		/// </summary>
		bool XMoveToSafe(int s, WaitingCallbackDelegate attenteDisponibiliteCallback = null);
		bool XMoveToSafe(double p, WaitingCallbackDelegate attenteDisponibiliteCallback = null);
		bool SetTiltAxisTarget(int t);
		bool SetRotationAxisTarget(int r);
		bool XMoveMetricOpenLoopNoWait(double p, WaitingCallbackDelegate attenteDisponibiliteCallback = null);
		bool SetTranslationAxisTarget(Position iecPosition);

		void SetCalibration(int couleur, Calibration calibration);
		Calibration GetCalibrationCourante();
		Calibration GetCalibrationAutreCouleur();

		Calibration GetCalibration(int couleur);
		bool runClosedLoopControl();

		void ModulationOn();
		void ModulationOff();
		void ChangementCouleur(byte color);
		int GetMinPasRelatifs(TypeMoteurEnum typeMoteur);
		int GetMaxPasRelatifs(TypeMoteurEnum typeMoteur);

		/// <summary>
		/// With xonly set, only the translation rail is zeroed.
		/// </summary>
		void moveToMechanicalZero(bool xonly = false);
		void FillMetrics(ZalvariaDeviceMetrics metrics);
		bool TestType();
		void Monitor();
	}
}
