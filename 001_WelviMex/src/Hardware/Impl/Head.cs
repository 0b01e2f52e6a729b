using ATBLib;
using WelviMex.BObjects;
using WelviMex.Properties;
using WelviMex.Services;
using log4net;
using System;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using MidaTra;
using MidaTra.Exceptions;

namespace WelviMex.Hardware.Impl;

internal abstract class Head : ILaserHead
{
    /// <summary>
    /// Log4Net
    /// </summary>
    internal static readonly ILog Log = LogManager.GetLogger(typeof(Head));

    private const int MaxPingRetries = 6;
    private const int TiltAndRotationVelocity = 100;
    protected const int HomeSwitchOffset = 40;

    protected enum RunState
    {
        Idle,
        Ready,
        Waiting,
        Checking,
        Faulty
    }

    public static event StatutTeteChangeEventHandler? HeadStatusChangeSystemEvent;

    /// <summary>
    /// Évènement du changement du statut de la tête.
    /// </summary>
    public void RaiseStatutTeteChangeEvent()
    {
        HeadStatusChangeSystemEvent?.Invoke(this);
    }

    #region Constructor

    protected Head(int pId, int pTilt, int pRot, string name)
    {
        DriverReady = false;
        //let the initialization do its job and it will change its value after
        StatutTete = StatutTeteEnum.Recovering;
        // nom de la tête
        TypeTete = name;

        // Adresses materielles
        RailAdr = pId;
        TetaAdr = pTilt;
        PhiAdr = pRot;

        // Position neutre laser en coordonnées "standard IEC 61217"
        IEC61217Axe = AxeEnum.Aucun;
        // Sens des axes
        InvertedX = false;
        HeadToTail = false;
        IsCalibrableAuto = true;

        RedCalibration = new Calibration();
        GreenCalibration = new Calibration();
        _offCalibration = new Calibration();

        // echelle en Pas/métre par défaut
        TiltScale = 27853.276755994764;
        RotationScale = 25578.472996911747;

        TetaMaxPasBruts = 3200;
        PhiMaxPasBruts = 3200;

        OnlyOneDiode = 0;
        ExtraData = 0;

        AxisLinearization = new LegacyLinearization(this);
    }

    #endregion

    /// <summary>
    /// Valeurs identiques utilisées pour la residence
    /// </summary>
    private int tetaOffsetOrigine = 20;

    private int phiOffsetOrigine = 20;

    // intensite de traversee
    protected int xCurIdle = 16384;
    // intensite de deplacement
    protected int xCurRun = 32767;
    protected int xCurMax = 16384; // max current during homing
    protected int xCurAcc = 32767; // Iacc.
    protected int tetaCurIdle = 0;
    protected int phiCurIdle = 0;
    // intensite de jeu
    protected int tetaCurRun = 22000;
    protected int phiCurRun = 22000;

    // signal
    private Calibration _offCalibration;
    private byte _laserActifInitial;
    private byte laserActif;

    private StatutTeteEnum _statutTete;

    /// <summary>
    /// Verfies the configuration file
    /// </summary>
    /// <param name="idpar">id of the configuration line</param>
    /// <param name="strpar">value from the configuration file</param>
    public void Configure(int idpar, string strpar)
    {
        var nfi = CultureInfo.InvariantCulture.NumberFormat;

        switch (idpar)
        {
            case 1:
                TranslationScale = Convert.ToDouble(strpar, nfi);
                break;

            case 2:
                EchCodeur = Convert.ToDouble(strpar, nfi);
                break;

            case 9:
                TiltScale = Convert.ToDouble(strpar, nfi);
                break;
            case 10:
                RotationScale = Convert.ToDouble(strpar, nfi);
                break;
            case 11:
                RailMaxPasBruts = Convert.ToInt32(strpar, nfi);
                break;
            case 15:
                xCurIdle = Convert.ToInt32(strpar, nfi);
                break;
            case 16:
                xCurRun = Convert.ToInt32(strpar, nfi);
                break;
            case 17:
                tetaCurIdle = Convert.ToInt32(strpar, nfi);
                break;

            case 18:
                tetaCurRun = Convert.ToInt32(strpar, nfi);
                break;
            case 19:
                phiCurIdle = Convert.ToInt32(strpar, nfi);
                break;
            case 20:
                phiCurRun = Convert.ToInt32(strpar, nfi);
                break;
            case 21:
                xCurMax = Convert.ToInt32(strpar, nfi);
                break;
            case 22:
                xCurAcc = Convert.ToInt32(strpar, nfi);
                break;
            case 31:
                TetaMaxPasBruts = Convert.ToInt32(strpar, nfi);
                break;

            case 33:
                tetaOffsetOrigine = Convert.ToInt32(strpar, nfi);
                break;
            case 41:
                PhiMaxPasBruts = Convert.ToInt32(strpar, nfi);
                break;
            case 43:
                phiOffsetOrigine = Convert.ToInt32(strpar, nfi);
                break;
            case 50:
                TypeTete = Convert.ToString(strpar).Trim();
                break;
            case 51:
                TetaAdr = Convert.ToInt32(strpar, nfi);
                break;
            case 52:
                PhiAdr = Convert.ToInt32(strpar, nfi);
                break;
            case 60:
                // The axis name is matched case-insensitively, and an unknown name throws.
                IEC61217Axe = (AxeEnum)Enum.Parse(typeof(AxeEnum), strpar, true);
                break;

            case 61:
                InvertedX = Convert.ToBoolean(strpar, nfi);
                break;

            case 62:
                HeadToTail = Convert.ToBoolean(strpar, nfi);
                break;
            case 63:
                IsCalibrableAuto = Convert.ToBoolean(strpar, nfi);
                break;
            case 64:
                XScale = Convert.ToDouble(strpar, nfi);
                break;
            case 71:
                OnlyOneDiode = Convert.ToInt16(strpar, nfi);
                break;
            case 72:
                ExtraData = Convert.ToInt16(strpar, nfi);
                break;
        }
    }

    #region Steppers initialization

    public void CreateSteppers()
    {
        CreateTranslationStepper();

        TranslationStepper.FailureEvent += OnTranslationStepperFailure;

        if (hasTiltAndRotation)
        {
            TiltStepper = StepperLightDrive.CreateInstance(TetaAdr, TetaMaxPasBruts);
            TiltStepper.FailureEvent += OnTiltOrRotationStepperFailure;

            RotationStepper = StepperLightDrive.CreateInstance(PhiAdr, PhiMaxPasBruts);
            RotationStepper.FailureEvent += OnTiltOrRotationStepperFailure;
        }
    }

    protected abstract void CreateTranslationStepper();

    /// <summary>
    /// With retries, a ping is attempted up to MaxPingRetries (6) times and the method stops at the
    /// first success. With noretries, it tries once.
    /// </summary>
    public bool DetectHeadRail(bool noretries = false)
    {
        for (var i = 0; i < (noretries ? 1 : MaxPingRetries); i++)
        {
            if (TranslationStepper.Ping())
                return true;
        }

        return false;
    }

    /// <summary>
    /// An open maintenance switch is treated as the head being removed (Offline). Any other failure
    /// reason puts the head in error.
    /// </summary>
    protected void OnTranslationStepperFailure(Stepper sender, Stepper.FailureReason reason)
    {
        if (reason == Stepper.FailureReason.Offline)
        {
            Log.WarnFormat("{0} is now offline", TypeTete);
            StatutTete = StatutTeteEnum.Offline;
            return;
        }

        Log.ErrorFormat("{0} is now in error", TypeTete);
        StatutTete = StatutTeteEnum.InError;
    }

    private void OnTiltOrRotationStepperFailure(Stepper sender, Stepper.FailureReason reason)
    {
        Log.ErrorFormat(
            $@"{TypeTete} is now in error because the stepper {sender.Address} reported {reason}");
        StatutTete = StatutTeteEnum.InError;
    }

    /// <summary>
    /// Sets the driver's mode for all steppers
    /// </summary>
    public void InitSteppersMode()
    {
        try
        {
            TranslationStepper.SetMode(SDRVMode.MODE_TGP);
        }
        catch (MidaTra.Exceptions.HardwareException e)
        {
            Log.ErrorFormat(
                TypeTete + ": Error setting mode for stepper " + TranslationStepper.Address + ": " + e.Message);
        }
    }

    protected abstract void InitXMotor();

    /// <summary>
    /// Sets the driver's mode for X and M_TtetaPhi
    /// </summary>
    public void InitAllSteppers()
    {
        try
        {
            InitXMotor();

            /* #83 demande de reduction du courant flottant des moteurs came et rotation */
            if (hasTiltAndRotation)
            {
                // The null-conditional operators make these calls skip quietly if the steppers
                // were not created.
                TiltStepper?.Init(TiltAndRotationVelocity, tetaOffsetOrigine, tetaCurIdle, tetaCurRun);
                RotationStepper?.Init(TiltAndRotationVelocity, phiOffsetOrigine, phiCurIdle, phiCurRun);
            }

            // The encoder-to-motor ratio is EchCodeur / TranslationScale. It is always pushed to
            // the fake device pool, keyed by the rail address cast to a byte.
            MidaTra.Fake.FakeATBPhysicalDevicePool.setEncoderRatio((byte)RailAdr, EchCodeur / TranslationScale);
        }
        catch (MidaTra.Exceptions.HardwareException e)
        {
            Log.ErrorFormat(TypeTete + ": Error in initializing motors : " + e.Message);
        }
    }

    public bool IsHomingNeeded()
    {
        var detectionRequired = false;
        if (hasTiltAndRotation)
        {
            detectionRequired = TiltStepper.IsHomingNeeded() || RotationStepper.IsHomingNeeded();
        }

        return detectionRequired || TranslationStepper.IsHomingNeeded();
    }

    /// <summary>
    /// Start searching home
    /// </summary>
    public void StartSearchingMechanicalHome(bool force)
    {
        TranslationStepper.StartSearchingMechanicalHome(force);

        if (hasTiltAndRotation)
        {
            TiltStepper.StartSearchingMechanicalHome(force);
            RotationStepper.StartSearchingMechanicalHome(force);
        }
    }

    /// <summary>
    /// Attends la résidence
    /// </summary>
    public void WaitMechanicalHome()
    {
        TranslationStepper.WaitMechanicalHome();

        if (hasTiltAndRotation)
        {
            TiltStepper.WaitMechanicalHome();
            RotationStepper.WaitMechanicalHome();
        }
    }

    /// <summary>
    /// The diodes that are lit at startup are read back from the rotation stepper's outputs and
    /// become both the initial color and the active color. The property setter is bypassed, so no
    /// outputs are rewritten and no event is raised.
    /// </summary>
    private void InitLasers()
    {
        try
        {
            byte actifDepart = getOutputs();
            LaserActifInitial = actifDepart;
            laserActif = actifDepart;
        }
        catch (MidaTra.Exceptions.HardwareException e)
        {
            Log.ErrorFormat(TypeTete + ": Erreur lors de l'initialisation du laser " + RailAdr + ": " + e.Message);
        }
    }

    public bool OnLine => StatutTete == StatutTeteEnum.Online;
    
    public abstract bool SurveilleAxeX();

    public abstract bool IsAtPosition(int xsteps);

    /// <summary>
    /// Without a calibration file, no axis is moved.
    /// </summary>
    public virtual void SetAllAxisTargetToCalibration()
    {
        //  #120966 La calibration Go-to n'a pas lieu d'être en l'absence de fichier de calibration.
        var caliSrv = ServiceFactory.Instance.GetCalibrationService();
        if (caliSrv.CalibrationFileFound)
        {
            try
            {
                if (hasTiltAndRotation)
                {
                    TiltToCalibration();
                    RotToCalibration();
                }

                SetTranslationAxisTarget(GetCalibration(LaserActif).X);
            }
            catch (MidaTra.Exceptions.HardwareException e)
            {
                Log.ErrorFormat(TypeTete + ": Erreur lors de l'initialisation de la calibration " + RailAdr + ": " +
                                e.Message);
            }
        }
    }

    /// <summary>
    /// Tilt and rotation are started without waiting so they run while the rail moves in closed
    /// loop. Only after the rail has settled does the method wait for both. An out-of-range X is
    /// skipped silently by XMoveToSafe.
    /// </summary>
    public void GoToCalibration(Calibration calibration, WaitingCallbackDelegate callback)
    {
        if (hasTiltAndRotation)
        {
            SetTiltAxisTarget(calibration.Tilt);
            SetRotationAxisTarget(calibration.Rotation);
        }

        XMoveToSafe(calibration.X, callback);

        if (hasTiltAndRotation)
        {
            TiltStepper.WaitDone(callback);
            RotationStepper.WaitDone(callback);
        }
    }

    public void GoToCalibration(WaitingCallbackDelegate? callback = null)
    {
        GoToCalibration(GetCalibrationCourante(), callback);
    }

    public void AttenteDisponibilite(TypeMoteurEnum typeMoteur, WaitingCallbackDelegate? callback = null)
    {
        if (typeMoteur == TypeMoteurEnum.RailX)
        {
            TranslationStepper.WaitDone(callback);
        }
        else if (hasTiltAndRotation && typeMoteur == TypeMoteurEnum.Teta)
        {
            TiltStepper.WaitDone(callback);
        }
        else if (hasTiltAndRotation && typeMoteur == TypeMoteurEnum.Phi)
        {
            RotationStepper.WaitDone(callback);
        }
    }

    /// <summary>
    /// Tilt and rotation targets are relative to the middle of the stepper's range, so 0 means
    /// centered.
    /// </summary>
    public bool SetTiltAxisTarget(int t)
    {
        return TiltStepper.TryGotoNowait(t + TiltStepper.MiddleOfRange);
    }

    public bool SetRotationAxisTarget(int r)
    {
        return RotationStepper.TryGotoNowait(r + RotationStepper.MiddleOfRange);
    }
    #endregion

    /// <summary>
    /// Waits for any current rail move to finish, then starts a move to absolute motor step 0
    /// without waiting for it to end.
    /// </summary>
    public virtual void Park()
    {
        TranslationStepper.WaitDone();
        TranslationStepper.GoToNoWait(0, GetRailXVelocity());
    }

    public bool TiltToCalibration()
    {
        return SetTiltAxisTarget(GetCalibration(LaserActif).Tilt);
    }

    public bool RotToCalibration()
    {
        return SetRotationAxisTarget(GetCalibration(LaserActif).Rotation);
    }

    #region Gestion des Moteurs

    /// <summary>
    /// Returns true when the target is outside [XStepsMin, XStepsMax] and nothing moves. Otherwise
    /// it blocks until the closed loop finishes and returns false, so true here means "not moved",
    /// not success.
    /// </summary>
    public bool XMoveToSafe(int s, WaitingCallbackDelegate? callback = null)
    {
        if (s < XStepsMin || s > XStepsMax)
            return true;

        SetTranslationAxisTarget(s);
        bool finished;
        // Each pass calls the callback and one state-machine step, then pumps Windows messages
        // until at least 100 ms have gone by since the start of the pass, so the loop runs at most
        // about ten times per second.
        do
        {
            var tStart = DateTime.Now;

            callback?.Invoke();

            // An exception from the state machine (timeout or out-of-limit) leaves this loop and
            // propagates to the caller.
            finished = runClosedLoopControl();

            // Dead loop pour perdre du temps sinon la pile repasse le controle en idle
            while ((DateTime.Now - tStart).TotalMilliseconds < 100)
            {
                Application.DoEvents();
            }
        } while (finished == false);

        return false;
    }

    public bool XMoveToSafe(double p, WaitingCallbackDelegate? attenteDisponibiliteCallback = null)
    {
        return XMoveToSafe(MetricToXSTeps(p), attenteDisponibiliteCallback);
    }

    public void LaserMoveToOpenLoop(double consigne, WaitingCallbackDelegate? attenteDisponibiliteCallback = null)
    {
        var xmetric = LaserIECPosToXMetric(consigne);
        XMoveMetricOpenLoopNoWait(xmetric, GetRailXVelocity(), attenteDisponibiliteCallback);
    }

    public bool XMoveMetricOpenLoopNoWait(double p, WaitingCallbackDelegate? attenteDisponibiliteCallback = null)
    {
        return XMoveMetricOpenLoopNoWait(p, GetRailXVelocity(), attenteDisponibiliteCallback);
    }

    private bool XMoveMetricOpenLoopNoWait(double p, short velocity,
        WaitingCallbackDelegate? attenteDisponibiliteCallback = null)
    {
        // Any move already in progress must finish first, because this path is open loop and
        // issues only one command.
        TranslationStepper.WaitDone(attenteDisponibiliteCallback);

        // The metric target is converted with TranslationScale to absolute motor steps, offset by
        // the middle of range. The cast truncates toward zero and does not round.
        var pasMesure = (int)(p * TranslationScale + TranslationStepper.MiddleOfRange);

        return TranslationStepper.GoToNoWait(pasMesure, velocity);
    }

    public bool MoveSelectedAxisTo(TypeMoteurEnum typeMoteur, int pos,
        WaitingCallbackDelegate? attenteDisponibiliteCallback = null)
    {
        bool error;
        switch (typeMoteur)
        {
            case TypeMoteurEnum.RailX:
                // Here pos is in XScale steps and is converted to metric first. Note the return
                // convention: error is the negation of the move result for the rail, but for tilt
                // and rotation it is the raw TryGotoNowait result.
                error = !XMoveMetricOpenLoopNoWait(pos / XScale, GetRailXVelocity(),
                    attenteDisponibiliteCallback);
                break;
            case TypeMoteurEnum.Teta:
                error = SetTiltAxisTarget(pos);
                break;
            case TypeMoteurEnum.Phi:
                error = SetRotationAxisTarget(pos);
                break;
            default:
                throw new ArgumentException(Messages.Exception_TypMotNonSup);
        }

        return error;
    }

    /// <summary>
    /// Encoder round
    /// </summary>
    /// <param name="xd">position</param>
    /// <returns>arrondi</returns>
    protected virtual int xround(double xd)
    {
        return (int)Math.Round(xd, 0);
    }

    /// <summary>
    /// Tells somebody what to do...
    /// </summary>
    /// <returns>true if the target is reached</returns>
    protected virtual bool arrived()
    {
        return deplErreur == 0;
    }

    protected virtual RunState getFinalState()
    {
        return RunState.Checking;
    }

    /// <summary>
    /// Returns true without moving when the head is not mobile or has no IEC axis. If the converted
    /// target falls outside the step range, the axis is sent to IEC position 0 (the calibration
    /// point of the current color) instead, and false is returned.
    /// </summary>
    public bool SetTranslationAxisTarget(Position iecPosition)
    {
        if (!IsMobile || IEC61217Axe == AxeEnum.Aucun)
            return true;

        double consigne = iecPosition.Get(IEC61217Axe);
        var result = true;

        var x = LaserIECPosToXSteps(consigne);
        if (x < XStepsMin || x > XStepsMax)
        {
            result = false;
            var newXPosition = LaserIECPosToXSteps(0);
            SetTranslationAxisTarget(newXPosition);
        }
        else
            SetTranslationAxisTarget(x);

        return result;
    }

    /// <summary>
    /// Setting a target only arms the state machine: if the rounded encoder position already equals
    /// the target, no move starts and State is left unchanged, but for a Faulty axis, which ends as
    /// a finished move would.
    /// </summary>
    public void SetTranslationAxisTarget(int xs)
    {
        xTarget = xround(xs);
        deplErreur = xTarget - XFromEncoderRounded;
        if (!arrived())
            State = RunState.Ready;
        else if (State == RunState.Faulty)
            State = getFinalState();
    }

    protected virtual void firstmotorcommand()
    {
    }

    protected virtual bool motorcommand()
    {
        return true;
    }

    /// <summary>
    /// Machine d'état de suivi de consigne
    /// </summary>
    protected RunState State;

    protected int xTarget;
    protected DateTime fsmT0;
    protected DateTime fsmTstab;
    protected int deplErreur;
    protected int CodeurOffsetOrigine;

    /// <summary>
    /// Machine d'état closed loop
    /// </summary>
    public bool runClosedLoopControl()
    {
        // Etat sur demande
        switch (State)
        {
            case RunState.Ready:
                if (arrived() == false)
                {
                    fsmT0 = DateTime.Now;
                    firstmotorcommand();
                    State = RunState.Waiting;
                }

                break;

            // Etat en suivi de consigne
            case RunState.Waiting:
                // Only when the stepper reports it has stopped is the encoder error recomputed;
                // while it is still moving, only the 45 s timeout below is checked.
                if (TranslationStepper.IsMoving() == false)
                {
                    var WaitingXfromEncoder = XFromEncoderRounded;

                    // Laisser la machine de service se stabiliser
                    Thread.Sleep(100);

                    // actualisation de l'erreur de position
                    deplErreur = xTarget - XFromEncoderRounded;

                    if (arrived())
                    {
                        fsmTstab = DateTime.Now;

                        State = getFinalState();
                    }
                    else
                    {
                        // A false return from motorcommand means the correction cannot be issued,
                        // which is reported as a hardware exception carrying the
                        // position-out-of-limit message.
                        if (motorcommand() == false)
                            throw new MidaTra.Exceptions.HardwareException(
                                string.Format(Messages.Exception_PosHorsLimite, TypeTete));
                    }

                    // on sort de la boucle d'attente
                    break;
                }

                // Elapsed time is measured from fsmT0, the moment the move started in Ready, not
                // from the last correction. So a long series of corrections that passes 45 000 ms
                // in total also puts the axis in Faulty and throws.
                if ((DateTime.Now - fsmT0).TotalMilliseconds > 45000)
                {
                    State = RunState.Faulty;
                    throw new MidaTra.Exceptions.HardwareException(
                        string.Format(Messages.Exception_LeDevNeRepPas, RailAdr));
                }

                break;
        }

        // Faulty, Ready and Waiting all return false. After a timeout the state stays Faulty, so
        // later calls do nothing and keep returning false until a new target sets Ready again, or
        // one already reached ends it.
        return State == RunState.Checking || State == RunState.Idle;
    }

    /// <summary>
    /// Only acts after a closed-loop move has ended in Checking. It logs an error when the encoder
    /// has drifted more than 0.1 from the target in XScale units. For example, with XScale = 1000
    /// steps per unit, a drift of 101 steps logs 0.1.
    /// </summary>
    public void runCheck()
    {
        if (State != RunState.Checking)
            return;

        deplErreur = xTarget - XFromEncoderRounded;
        // deplErreur is an int divided by a double, so the division is in floating point and small
        // drifts are not truncated to zero.
        var offset = Math.Abs(deplErreur / this.XScale);
        if (offset > 0.1)
            Log.ErrorFormat("{0} axis moved unexpectedly of : {1:0.0}  mm", TypeTete, offset);
    }

    public void moveToMechanicalZero(bool xonly = false)
    {
        bool withTiltAndRotation = hasTiltAndRotation && !xonly;
        // All axes are started together before any wait, so they move in parallel. xonly limits
        // the move to the rail.
        TranslationStepper.TryGotoNowait(TranslationStepper.MiddleOfRange);
        if (withTiltAndRotation)
        {
            TiltStepper.TryGotoNowait(TiltStepper.MiddleOfRange);
            RotationStepper.TryGotoNowait(RotationStepper.MiddleOfRange);
        }

        TranslationStepper.WaitDone();
        if (withTiltAndRotation)
        {
            TiltStepper.WaitDone();
            RotationStepper.WaitDone();
        }
    }

    public void FillMetrics(ZalvariaDeviceMetrics metrics)
    {
        TranslationStepper.FillMetrics(metrics);
    }

    #endregion

    #region Geometrie

    public abstract double XFromEncoder { get; }

    public double readXMetric()
    {
        return XFromEncoder / XScale;
    }

    /// <summary>
    /// Méthode de conversion des pos encoder en angles standard iec
    /// </summary>
    /// <param name="steps">position</param>
    /// <returns></returns>
    private double XStepsToLaserIECPos(int steps)
    {
        var calibration = GetCalibrationCourante();
        double iec = AxisLinearization.DirectLinearization(XStepsToMetric(steps)) -
                     AxisLinearization.DirectLinearization(XStepsToMetric(calibration.X));
        if (!InvertedX)
            return iec;

        return -iec;
    }

    /// <summary>
    /// Méthode de conversion des angles standard iec en pos encoder
    /// </summary>
    /// <param name="iec">Angle </param>
    /// <returns>position pas</returns>
    private double LaserIECPosToXMetric(double iec)
    {
        double cible = InvertedX ? -iec : iec;
        var calibration = GetCalibrationCourante();
        double xZero = AxisLinearization.DirectLinearization(XStepsToMetric(calibration.X));
        return AxisLinearization.InverseLinearization(cible + xZero);
    }

    /// <summary>
    /// position absolue en pas moteur de la tête
    /// </summary>
    /// <returns>Retourne la position en Step entière </returns>
    public int XFromEncoderRounded => xround(XFromEncoder);

    private int LaserIECPosToXSteps(double iec)
    {
        var xmetric = LaserIECPosToXMetric(iec);
        return MetricToXSTeps(xmetric);
    }

    /// <summary>
    /// Gets the calibration of the current color
    /// </summary>
    /// <returns></returns>
    public virtual Calibration GetCalibrationCourante()
    {
        return GetCalibration(LaserActif);
    }

    /// <summary>
    /// If red is lit, including red and green together, this returns green. Otherwise it returns
    /// red, including when everything is off.
    /// </summary>
    public virtual Calibration GetCalibrationAutreCouleur()
    {
        return GetCalibration((LaserActif & (int)Couleur.Rouge) > 0
            ? (int)Couleur.Vert
            : (int)Couleur.Rouge);
    }

    /// <summary>
    /// Retourne la calibration de la couleur fournie en paramètre.
    /// </summary>
    /// <param name="couleur"> 4: red; 2:green; 6:red et green; 0:off</param>
    public Calibration GetCalibration(int couleur)
    {
        if ((couleur & (int)Couleur.Rouge) != 0)
            return RedCalibration;
        else if ((couleur & (int)Couleur.Vert) != 0)
            return GreenCalibration;
        else
            return _offCalibration;
    }

    /// <summary>
    /// Retourne la calibration de la couleur fournie en paramètre.
    /// </summary>
    /// <param name="couleur">4: red; 2:green; 6:red et green</param>
    public void SetCalibration(int couleur, Calibration calibration)
    {
        if ((couleur & (int)Couleur.Rouge) != 0)
            RedCalibration = calibration;
        else if ((couleur & (int)Couleur.Vert) != 0)
            GreenCalibration = calibration;
        else
            _offCalibration = calibration;
    }

    /// <summary>
    /// Converti une position en métres en position en pas moteurs 
    /// </summary>
    /// <param name="consigne"></param>
    /// <returns> la conversion </returns>
    public int MetricToXSTeps(double consigne)
    {
        return (int)Math.Round(consigne * XScale, 0);
    }

    /// <summary>
    /// Converti une position en pas moteurs en position en métres 
    /// </summary>
    /// <param name="consigne"></param>
    /// <returns> la conversion </returns>
    public double XStepsToMetric(int pas)
    {
        return pas / XScale;
    }

    public int GetMinPasRelatifs(TypeMoteurEnum typeMoteur)
    {
        int res;
        switch (typeMoteur)
        {
            case TypeMoteurEnum.RailX:
                res = XStepsMin;
                break;
            case TypeMoteurEnum.Teta:
                res = -(TiltStepper.MiddleOfRange);
                break;
            case TypeMoteurEnum.Phi:
                res = -(RotationStepper.MiddleOfRange);
                break;
            default:
                throw new ArgumentException(Messages.Exception_TypMotNonSup);
        }

        return res;
    }

    public int GetMaxPasRelatifs(TypeMoteurEnum typeMoteur)
    {
        int res;
        switch (typeMoteur)
        {
            case TypeMoteurEnum.RailX:
                res = XStepsMax;
                break;
            case TypeMoteurEnum.Teta:
                res = TiltStepper.MiddleOfRange;
                break;
            case TypeMoteurEnum.Phi:
                res = RotationStepper.MiddleOfRange;
                break;
            default:
                throw new ArgumentException(Messages.Exception_TypMotNonSup);
        }

        return res;
    }

    #endregion

    #region Properties

    /// <summary>
    /// Class representant CrypaDevice
    /// </summary>
    public IStepper? Translation => TranslationStepper;

    protected Stepper? TranslationStepper { get; set; }

    /// <summary>
    /// Class representant Tilt
    /// </summary>
    public IStepper? Tilt => TiltStepper;

    protected Stepper? TiltStepper { get; set; }

    /// <summary>
    /// Class representant Rot
    /// </summary>
    public IStepper? Rotation => RotationStepper;

    protected Stepper? RotationStepper { get; set; }

    /// <summary>
    /// Calibration rouge
    /// </summary>
    public Calibration RedCalibration { get; set; }

    /// <summary>
    /// Calibration vert
    /// </summary>
    public Calibration GreenCalibration { get; set; }

    /// <summary>
    /// The status event fires only on a real change, so setting the same status again raises
    /// nothing.
    /// </summary>
    public StatutTeteEnum StatutTete
    {
        get => _statutTete;
        set
        {
            if (value != _statutTete)
            {
                _statutTete = value;
                RaiseStatutTeteChangeEvent();
            }
        }
    }

    public bool InvertedX { get; private set; }

    public bool HeadToTail { get; private set; }

    /// <summary>
    /// Addresses
    /// </summary>
    public int RailAdr { get; private set; }

    public int PhiAdr { get; private set; }
    public int TetaAdr { get; private set; }

    /// <summary>
    /// Direction neutre de la tête
    /// </summary>
    public AxeEnum IEC61217Axe { get; private set; }

    /// <summary>
    /// Il ne s'agit pas de la position en metre d'un motor
    /// il s'agit du nombre de pas d'une moteur divisé par le nombre de pas d'un mettre
    /// </summary>
    public double XScale { get; protected set; }

    /// <summary>
    /// Indique le nombre de pas en x par metre
    /// </summary>
    public double TranslationScale { get; protected set; }

    public double TiltScale { get; private set; }
    public double RotationScale { get; private set; }
    private int TetaMaxPasBruts { get; set; }
    private int PhiMaxPasBruts { get; set; }
    public int RailMaxPasBruts { get; protected set; }

    /// <summary>
    /// Position encodeur dans l'« offset » (Taux d'erreur en "%")
    /// (Pas d'une encodeur dans un pas d'un moteur)
    /// NE JAMAIS UTILISER POURCENTAGE
    /// </summary>
    protected double EchCodeur { get; set; }

    /// <summary>
    /// The rail range is symmetric around the stepper's middle of range, rescaled from motor steps
    /// to XScale steps. For example, a MiddleOfRange of 10 000, XScale 1000 and TranslationScale
    /// 2000 gives ±5000.
    /// </summary>
    public int XStepsMin => (int)(-TranslationStepper.MiddleOfRange * XScale / TranslationScale);

    public int XStepsMax => (int)(TranslationStepper.MiddleOfRange * XScale / TranslationScale);

    public int tiltStepsMin => -(TiltStepper.MiddleOfRange);
    public int tiltStepsMax => TiltStepper.MiddleOfRange;

    public int rotStepsMin => -(RotationStepper.MiddleOfRange);
    public int rotStepsMax => RotationStepper.MiddleOfRange;

    /// <summary>
    /// With InvertedX set, the step limits swap ends, so the minimum still maps to the lower IEC
    /// value.
    /// </summary>
    public double LaserIECPosMin => XStepsToLaserIECPos(InvertedX ? XStepsMax : XStepsMin);
    public double LaserIECPosMax => XStepsToLaserIECPos(InvertedX ? XStepsMin : XStepsMax);

    public double XMinMetric => XStepsToMetric(XStepsMin);
    public double XMaxMetric => XStepsToMetric(XStepsMax);

    public int OnlyOneDiode { get; private set; }
    public int ExtraData { get; set; }

    public double IECPosLaser => XStepsToLaserIECPos(XFromEncoderRounded);
    /// <summary>
    /// Gets the linearization class.
    /// </summary>
    public ILinearization AxisLinearization { get; }

    public string TypeTete { get; private set; }

    public bool PresenceTete => OnLine || StatutTete == StatutTeteEnum.Recovering;
    
    public abstract bool IsMobile { get; }
    public bool DriverReady { get; set; }

    public bool IsCalibrableAuto { get; private set; }
    public virtual bool InvertedTilt => InvertedX;

    public virtual byte LaserActifInitial
    {
        get => _laserActifInitial;
        set => _laserActifInitial = (byte)(value & (int)Couleur.Both);
    }

    /// <summary>
    /// Changing the color turns everything off first, clearing both diodes and the reflectometer
    /// output, and only then sets the new bits. When no head is present, only the stored value
    /// changes and no outputs are driven.
    /// </summary>
    public virtual byte LaserActif
    {
        get => laserActif;
        set
        {
            if (laserActif != value)
            {
                if (PresenceTete)
                {
                    // Any request with a diode bit is forced to the single usable diode:
                    // OnlyOneDiode 1 keeps red and 2 keeps green, even if only the other color was
                    // asked for. Other bits such as Modulation are kept.
                    if ((value & (int)Couleur.Both) != 0)
                    {
                        //Si l'utilisateur souhaite les deux diodes, et que l'une d'entre elles est inutilisable,
                        //alors la diode qui est toujours accessible s'allume toute seule.
                        if (OnlyOneDiode == 1)
                        {
                            value = (byte)(value & ~(int)Couleur.Vert);
                            value |= (int)Couleur.Rouge;
                        }
                        else if (OnlyOneDiode == 2)
                        {
                            value = (byte)(value & ~(int)Couleur.Rouge);
                            value |= (int)Couleur.Vert;
                        }
                    }

                    //désalumage des sorties avant de laluler la nouvelle valeur(pour être conforme avec les sorties NILE et MAX)
                    setOutputs(0, (int)Couleur.Both + (int)TypeVision.Reflectometre);
                    setOutputs(value, 0);
                }
                //fin mise à jour charge

                //sauvegarde de la position laser OFF
                if (value == 0)
                    _offCalibration = GetCalibration(laserActif);

                laserActif = value;
                // The status event is raised on every real color change, even though StatutTete
                // itself does not change.
                RaiseStatutTeteChangeEvent();
            }
        }
    }

    /// <summary>
    /// Reading returns the same value as LaserActif. Writing also records the diode bits as the
    /// initial color, before the hardware is switched.
    /// </summary>
    public virtual byte LaserUser
    {
        get => laserActif;
        set
        {
            LaserActifInitial = (byte)(value & (int)Couleur.Both);
            LaserActif = value;
        }
    }
    /// <summary>
    /// The motor position is centered on the middle of range and converted from motor steps to
    /// XScale steps. Like XStepsMin and XStepsMax, the result is not rounded.
    /// </summary>
    public double XFromMotor => (TranslationStepper.ReadPosition() - TranslationStepper.MiddleOfRange) *
                                XScale / TranslationScale;

    public int TiltFromMotor
    {
        get
        {
            if (!hasTiltAndRotation)
            {
                return 0;
            }

            return TiltStepper.ReadPosition() - TiltStepper.MiddleOfRange;
        }
    }

    public int RotationFromMotor
    {
        get
        {
            if (!hasTiltAndRotation)
            {
                return 0;
            }

            return RotationStepper.ReadPosition() - RotationStepper.MiddleOfRange;
        }
    }

    #endregion

    #region Initialization

    /// <summary>
    /// Make all the initialization needed on the head
    /// </summary>
    /// <param name="step">step to make</param>
    /// <param name="warmInit">Initialization without error (if we already have mechanical home -> used for the STB260)</param>
    public void Initialization(int step, bool warmInit = false)
    {
        switch (step)
        {
            case 0: // StartInitialization
                StartInitialization();
                break;

            case 1: // MoreInitialization
                MoreInitialization(warmInit);
                break;

            case 2: // WaitEndOfInitialization
                WaitEndOfInitialization();
                break;
        }
    }

    /// <summary>
    /// Each failure stops at a final status: no ping gives Offline and a wrong type gives InError.
    /// MoreInitialization then does nothing, because PresenceTete is false for both.
    /// </summary>
    private void StartInitialization()
    {
        DriverReady = false;
        //let the initialization do its job and it will change its value after
        StatutTete = StatutTeteEnum.Recovering;

        CreateSteppers();

        if (DetectHeadRail() == false)
        {
            StatutTete = StatutTeteEnum.Offline;
            return;
        }

        if (TestType() == false)
        {
            StatutTete = StatutTeteEnum.InError;
            return;
        }

        //Here the head is physically detected
        InitSteppersMode();
    }

    private void MoreInitialization(bool warmInit = false)
    {
        if (PresenceTete == false)
            return;

        InitAllSteppers();
        InitLasers();

        //That can take a long time.
        StartSearchingMechanicalHome(!warmInit);
    }

    public bool TestType()
    {
        if (GlobalConfiguration.Instance.UseAtbLibFake)
        {
            return true;
        }

        return TranslationStepper.TestType();
    }

    /// <summary>
    /// Only a head still Recovering becomes Online. If a stepper failure event moved it to InError
    /// or Offline during homing, that status is kept and DriverReady stays false.
    /// </summary>
    private void WaitEndOfInitialization()
    {
        WaitMechanicalHome();

        InitEncoder();

        // DriverReady is set only here, together with the switch to Online.
        if (StatutTete == StatutTeteEnum.Recovering)
        {
            StatutTete = StatutTeteEnum.Online;

            //Set initialisation of the head has a completed
            DriverReady = true;
        }
    }

    /// <summary>
    /// Initialise les echelles,positions,et  intensites des moteurs
    /// les offset des steppers,les intensités par étape(TranslationSteppers.MaxCurrentValue,Idle,Run)
    /// </summary>
    public abstract void InitEncoder();

    protected abstract short GetRailXVelocity();

    #endregion

    #region Actions

    protected virtual bool hasTiltAndRotation => true;

    /// <summary>
    /// The laser diodes are driven through the rotation stepper's output lines. Heads without tilt
    /// and rotation have no RotationStepper for this.
    /// </summary>
    internal void setOutputs(byte oset, byte oclr)
    {
        RotationStepper.SetOutputs(oset, oclr);
    }

    internal byte getOutputs()
    {
        return RotationStepper.GetOutputs();
    }

    public void ModulationOn()
    {
        LaserActif = (byte)(LaserActif | (byte)Couleur.Modulation);
    }

    public void ModulationOff()
    {
        LaserActif = (byte)(LaserActif & ~(byte)Couleur.Modulation);
    }

    #endregion

    public void ChangementCouleur(byte color)
    {
        if (OnLine)
        {
            if (color == 0)
                LaserActif = 0;
            else
                LaserUser = color;

            if (ServiceFactory.Instance.GetCalibrationService().CalibrationFileFound)
                GoToCalibration();
        }
    }

    #region Monitoring

    public void Monitor()
    {
        switch (StatutTete)
        {
            case StatutTeteEnum.Online:
                MonitorOnline();
                break;
            case StatutTeteEnum.Offline:
                MonitorOffline();
                break;
            case StatutTeteEnum.Recovering:
                // Ne devrait logiquement pas exister.
                CheckIfReinitializationNeeded();
                break;
            case StatutTeteEnum.InError:
                // Rien possible en automatique. l'utilsateur peut tenter de réinitialiser via Software Mantainance.
                break;
            default:
                throw new ArgumentOutOfRangeException();
        }
    }

    /// <summary>
    /// A head whose driver is ready and needs no homing is only marked Online again. Otherwise it
    /// goes through the full start, initialization and homing sequence, then returns to the current
    /// calibration.
    /// </summary>
    protected void CheckIfReinitializationNeeded()
    {
        //  #100688 et #97296 : Faut pas réinitialiser la tête tout le temps!
        if (DriverReady && IsHomingNeeded() == false)
        {
            StatutTete = StatutTeteEnum.Online;
        }
        else
        {
            // Warm init passes false to the homing search, so it does not force a new search.
            StartInitialization();
            MoreInitialization(true);
            WaitEndOfInitialization();

            GoToCalibration();
        }
    }

    private void MonitorOffline()
    {
        try
        {
            if (DetectHeadRail())
            {
                Log.InfoFormat("{0} is connected", TypeTete);
                if (SurveilleAxeX())
                {
                    CheckIfReinitializationNeeded();
                }
                else
                {
                    StatutTete = StatutTeteEnum.InError;
                }
            }
        }
        catch (Exception e)
        {
            Log.ErrorFormat("{0}: Offline: {1}", TypeTete, e.Message);
        }
    }

    private void MonitorOnline()
    {
        try
        {
            if (DetectHeadRail())
            {
                // This runs on every online cycle while the rail answers a ping. Because of the
                // DriverReady check it does not reinitialize an axis that is already homed.
                CheckIfReinitializationNeeded();

                if(!SurveilleAxeX())
                {
                    Log.ErrorFormat(TypeTete + " is now in error");
                    StatutTete = StatutTeteEnum.InError;
                }
            }
            else
            {
                Log.WarnFormat(TypeTete + " is offline");
                StatutTete = StatutTeteEnum.Offline;
            }
        }
        catch (Exception e)
        {
            Log.ErrorFormat(TypeTete + ": Online: " + e.Message);
        }
    }

    #endregion
}
