using log4net;
using System;
using System.Runtime.InteropServices;
using System.Threading;
using ATBLib;
using MidaTra.Exceptions;
using MidaTra.Interceptor;
using MidaTra.Properties;

namespace MidaTra.AldetiaRewrite
{
    /// <summary>
    /// Classe d'acquisition du laser avec filtre de type moyenne mobile.
    /// </summary>
    public class ManagedAldetia 
    {
        /// <summary>
        /// More than this many consecutive bad readings in the centering loop raise E_SENSORLOST; a
        /// good reading resets the count.
        /// </summary>
        private const int SEN_LOST_THRESHOLD = 10;

        /// <summary>
        /// Default axis wait timeout in milliseconds; WaitAxis raises the timeout error once
        /// elapsed time exceeds it.
        /// </summary>
        private const long MOT_TO = 30000;

        /// <summary>
        /// Velocity passed to the search move toward To, used only when the cell was not seen at
        /// the start.
        /// </summary>
        private const short VEL_SEARCH = 100;

        private static readonly ILog log = LogManager.GetLogger(typeof(ManagedAldetia));

        private const int MAX_READ_TRY = 5;

        private const int READ_SENSOR_RETRY_DELAY = 250;

        //! En dessous de cette valeur, on est considere comme dans le centre de la cellule.
        private const int CELL_IN = 1000;

        private const int SENSOR_ADDRESS = 16;

        //! Angle entre le laser et la cellule, en nombre de pas, pour application method 2.
        private const int INIMOVE_HIT = 400;    // CELL_IN/(2*pi*98*.5)

        private const int INIMOVE_HITM = 1200;  // CELL_IN/(2*pi*98*.2)

        //! Coef multiplicateur pour la premiere approche.
        private const int CELLGAIN_HIT = 50;    // 100/(2*pi*98*50*.5) <> 0.5 deg for 50 cell unit

        private const int CELLGAIN_HITM = 10;   // 100/(2*pi*98*10*.2) <> 0.5 deg for 10 cell unit

        #region Attributs

        /// <summary>
        /// Single sensor device shared by every read; all readings land in sen1, so only one cell
        /// is tracked at a time.
        /// </summary>
        private ATBLib.IATBDevice sensor = MidatraModules.Instance.CreateDeviceForAldetia("Generic", string.Empty, SENSOR_ADDRESS);

        private bool UseSmartProxy;

        private SensorData sen1 = new SensorData();

        /// <summary>
        /// Constructeur de la classe.
        /// </summary>
        /// <param name="useSmartProxy">true - utiliser le SmartProxy, false - utiliser le SmartController.</param>
        public ManagedAldetia(bool useSmartProxy)
        {
            this.UseSmartProxy = useSmartProxy;
        }

        #endregion

        public bool IsCellOK()
        {
            return this.sen1.Ok;
        }

        public int GetCellRaw()
        {
            return (int)this.sen1.Dif;
        }

        public int GetCellFiltered()
        {
            return (int)this.sen1.Filtered;
        }


        #region Traduction erreurs

        /// <summary>
        /// Decodage de l'erreur.
        /// </summary>
        /// <param name="Err">Code erreur.</param>
        /// <returns></returns>
        public string DecodeError(int Err)
        {
            switch (Err)
            {
                case ZalvariaDeviceInterceptor.E_TIMEOUT:
                    return Messages.Timeout;
                case (int)CYAct.ACT_ABORT:
                    return Messages.Operationcancelled;
                case (int)CYErr.E_CENTERINGIMPOSSIBLE:
                    return Messages.CenteringImpossible;
                case (int)CYErr.E_INOPSCAN:
                    return Messages.InopScan;
                case (int)CYErr.E_SENSORLOST:
                    return Messages.SensorLost;
                case (int)CYErr.E_AXISLOCKED:
                    return Messages.AxisLocked;
                default:
                    return "System error (ManagedAldetia.CreateError) ";
            }
        }
        #endregion

        /// <summary>
        /// Déclenche le relevé des valeurs des 3 capteurs
        /// </summary>
        /// <param name="sen1"></param>
        /// <param name="sen2"></param>
        /// <param name="sen3"></param>
        public void TrigThreeSensors(int sen1, int sen2, int sen3)
        {
            int triggers;

            if (this.UseSmartProxy)
            {
                // Cas d'activation des Triggers par SmartProxy
                triggers = ((int)(0xFF000000L           // CMD_TRIGGER
                    + (sen3 << 16)
                    + (sen2 << 8)
                    + sen1));
            }
            else
            {
                // Cas d'activation des Triggers par SmartController
                triggers = (1 << (sen1 - 1))
                    | (1 << (sen2 - 1))
                    | (1 << (sen3 - 1));
            }

            try
            {
                int response = 0;
                sensor.ExecuteLE(1, triggers, ref response);
            }
            catch (System.Exception e)
            {
                log.Warn("TrigThreeSensors failed", e);
            }
        }

        /// <summary>
        /// Lecture d'un capteur sans filtre.
        /// </summary>
        /// <param name="ncell"></param>
        /// <exception cref="COMException"></exception>
        private unsafe void ReadOneSensorLL(int ncell, CYAlignConfig cfg)
        {
            int trigger;

            if (this.UseSmartProxy)
            {
                //Hd: Cas d'activation des Triggers par SmartProxy
                trigger = (int)(0xFF000000L + (ncell == 0 ? cfg.Channel1 : cfg.Channel2));
            }
            else
            {
                //Hd: Cas d'activation des Triggers par SmartController
                trigger = 1 << ((ncell == 0 ? cfg.Channel1 : cfg.Channel2) - 1);
            }

            ATBRsp* rsp;

            try
            {
                int response = 0;
                sensor.ExecuteLE(1, trigger, ref response);
            }
            catch (Exception)
            {
                log.WarnFormat("ReadOneSensor failed");
                // A failed trigger marks the reading bad but pushes nothing into the filter, so
                // the moving average keeps its earlier samples.
                sen1.Ok = false;
                sen1.Dif = 0;
                return;
            }

            // Reads the response pointer into rsp; TAG carries the raw sensor word decoded by
            // SensorData.Set.
            sensor.ResponsePtr((IntPtr)(&rsp));
            sen1.Set((ushort)rsp->TAG, ((ncell == 0 ? cfg.ReversedSensor1 : cfg.ReversedSensor2) != 0) ? -1 : 1);
        }

        /// <summary>
        /// Lecture d'un capteur avec filtre MAV.
        /// </summary>
        /// <param name="ncell"></param>
        /// <param name="progress"></param>
        public void ReadOneSensorFiltered(int ncell, ICYProgress progress, CYAlignConfig cfg)
        {
            //! Purge 3 pour éviter les rebonds.
            for (int i = 0; i < 3; i++)
            {
                ReadOneSensorLL(ncell, cfg);
            }

            // The reset comes after the purge, so the three purge reads never reach the average.
            sen1.Reset(cfg.FilterStrength);

            // With FilterStrength 5, the filter holds exactly the 5 fresh samples after this loop;
            // bad samples are skipped, so it may hold fewer.
            for (int i = 0; i < cfg.FilterStrength; i++)
            {
                ReadOneSensorLL(ncell, cfg);
            }

            Progress(progress);
        }

        /// <summary>
        /// Estime la valeur adaptée pour retourner au centre.
        /// </summary>
        /// <param name="small"></param>
        /// <returns></returns>
        private int getStepsToCenter(bool small)
        {
            // Integer division with a floor of 1, so it never returns zero. Example: filtered 730
            // with the large gain gives 730/50 = 14 steps; with the small gain, 730/10 = 73.
            return Math.Max(1, Math.Abs(GetCellFiltered()) / (small ? CELLGAIN_HITM : CELLGAIN_HIT));
        }

        /// <summary>
        /// AldeTiaCORE::CenterCell() {outline}
        /// </summary>
        /// <param name="xmin"></param>
        /// <param name="ncell"></param>
        /// <param name="xmax"></param>
        /// <param name="pRail"></param>
        /// <param name="small"></param>
        /// <param name="From"></param>
        /// <param name="To"></param>
        /// <param name="Config"></param>
        /// <param name="pRevRail"></param>
        /// <param name="pCallback"></param>
        /// <returns>delta - differentiel sur le poids moteur entre les positions avant et apres</returns>
        /// <exception cref="COMException"></exception>
        public int CenterCell(int ncell, int xmin, int xmax,
            ISDRVTrajectory pRail,
            bool small, int From, int To,
            CYAlignConfig Config, bool pRevRail,
            ICYProgress pCallback)
        {
            int currentPos = -99999; //! système de coordonnées 

            int startPos = -99999;

            // Direction factor: pRevRail flips which way a positive cell reading drives the rail.
            int direction = (pRevRail) ? 1 : -1;

            try
            {
                ISDRVDevice pDev = pRail.Device();

                ReadOneSensorFiltered(ncell, null, Config);
                var cellOK = IsCellOK();

                Progress(pCallback);

                // Recupere l'erreur
                if (!cellOK)
                {
                    // Si c'est une scan reduite, abandon
                    if (small)
                        throw new DeviceException(pDev, MidaTra.Properties.Messages.NoScanOnSmall);

                    // Search: go to From at default speed, then sweep slowly toward To, stopping
                    // as soon as the laser is seen.
                    MoveAxis(pRail, small, false, From, 0, 0);
                    WaitAxis(pRail, small, MOT_TO, 100);
                    MoveAxis(pRail, small, false, To, VEL_SEARCH, 0);
                    if (!WaitAxisCheckingLaser(ncell, pRail, small, ref Config))
                        CreateError((int)CYErr.E_INOPSCAN);
                }

                // Already within TargetRadius: no move is made and 0 is returned.
                if (Math.Abs(GetCellFiltered()) < Config.TargetRadius)
                    return 0;

                pRail.Device().PingEx(0);
                currentPos = pRail.Device().Status().Position;
                startPos = currentPos;

                int old_sgn = Math.Sign(GetCellFiltered());

                int nextStep;

                int consecutiveErrorsCount = 0;

                // Near the centre the step scales with the reading; far away a fixed first step of
                // 400 or 1200 is used.
                if (Math.Abs(GetCellFiltered()) < CELL_IN)
                {
                    nextStep = direction * old_sgn * this.getStepsToCenter(small);
                }
                else
                {
                    nextStep = direction * old_sgn * (small ? INIMOVE_HITM : INIMOVE_HIT);
                }

                while (true)
                {
                    // A bad reading makes no move and only re-reads, so up to SEN_LOST_THRESHOLD
                    // misses are tolerated.
                    if (!IsCellOK())
                    {
                        consecutiveErrorsCount++;
                        if (consecutiveErrorsCount > SEN_LOST_THRESHOLD)
                            CreateError((int)CYErr.E_SENSORLOST);
                    }
                    else
                    {
                        consecutiveErrorsCount = 0;

                        int val = GetCellFiltered();

                        if (Math.Abs(val) < Config.TargetRadius)
                        {
                            break;                                  // We are focused !!!
                        }

                        //! On vient de depasser le centre
                        if ((old_sgn * Math.Sign(val)) < 0)
                        {
                            if (Math.Abs(nextStep) < 2)
                            {
                                break;
                            }
                            else
                                nextStep = nextStep / 2;
                        }

                        //! Reste-t-il très loin du centre ?
                        if (Math.Abs(GetCellFiltered()) < CELL_IN)
                        {
                            int gtcSteps = this.getStepsToCenter(small);
                            if (gtcSteps < Math.Abs(nextStep))
                            {
                                nextStep = gtcSteps;
                            }
                        }

                        // Only the magnitude is kept; the direction always comes from the current
                        // reading sign and direction.
                        nextStep = (direction * Math.Sign(val) * Math.Abs(nextStep)); // || direction in {-1, 1} || s in {-1, 1}

                        old_sgn = Math.Sign(val);

                        //! Combien de pas faut il pour arriver sur le centre ? 
                        int gotoPos = (currentPos + nextStep);
                        //! Securite : ajuster en fonction des butees. 
                        if (gotoPos < xmin)
                            gotoPos = xmin;
                        if (gotoPos > xmax)
                            gotoPos = xmax;
                        //! Si rien a faire on fait une faute. 
                        if (gotoPos == currentPos)
                            throw new DeviceException(pRail.Device(), string.Format(MidaTra.Properties.Messages.Exception_DeplacementMoteurHorsCourse, pRail.Device().Address(), (currentPos + nextStep)));

                        pRail.Goto(gotoPos, 0, 0, 0);
                        WaitAxis(pRail, small, MOT_TO, 25);
                        // The position is re-read from the device, not taken as gotoPos, so the
                        // returned delta reflects the actual motion.
                        currentPos = pRail.Device().Status().Position;
                    }

                    ReadOneSensorFiltered(ncell, pCallback, Config);
                    Progress(pCallback);
                }
            }
            catch (COMException e)
            {
                this.HandleCOMException(e, pRail, null);
            }

            // If the target was reached without moving, startPos and currentPos both stay at -99999 and
            // the result is 0.
            return (startPos - currentPos);
        }

        /// <summary>
        /// Premier arret : fonction de recapture.
        /// </summary>
        /// <param name="ncell"></param>
        /// <param name="pRail"></param>
        /// <param name="small"></param>
        /// <param name="Config"></param>
        /// <returns>true si la cellule a ete trouvee pendant le deplacement.</returns>
        /// <exception cref="COMException"></exception>
        private unsafe bool WaitAxisCheckingLaser(int ncell, ISDRVTrajectory pRail, bool small, ref CYAlignConfig Config)
        {
            bool cellFound = false;
            ISDRVDevice pDev = pRail.Device();
            SDRVStatus* pStat = (SDRVStatus*)pDev.StatusPtr();

            while (!cellFound)
            {
                pDev.PingEx(0);

                if (pStat->IsTrjDone != 0)
                {
                    break;
                }

                // Unfiltered reads: the filter window from the last Reset keeps averaging these
                // samples during the sweep.
                ReadOneSensorLL(ncell, Config);

                if (IsCellOK() && Math.Abs(GetCellFiltered()) > CELL_IN)
                {
                    pRail.Stop(0, 0);
                    WaitAxis(pRail, small, MOT_TO, 100);
                    cellFound = true;
                    break;
                }
            }

            return cellFound;
        }
        #region Wait Axis

        /// <summary>
        /// Turn the Device out of sequence.
        /// </summary>
        /// <param name="address">.</param>
        /// <param name="signedsteps">.</param>
        public void TurnDevice(byte address, int signedsteps, int lowlimit = 0, int highlimit = 0)
        {
            IATBDevice dev = MidatraModules.Instance.CreateDeviceForAldetia("SmartDRIVE", string.Empty, address);

            ISDRVTrajectory trj = dev as ISDRVTrajectory;

            try
            {
                dev.PingEx(0);
                // Relative move from the current position; clamping applies only when highlimit is
                // non-zero.
                int target = (signedsteps + trj.Device().Status().Position);
                if (highlimit != 0)
                {
                    if (target < lowlimit)
                        target = lowlimit;
                    if (target > highlimit)
                        target = highlimit;
                }

                trj.Goto(target, 0, 0, 0);
                // CELL_IN is used here as the wait argument.
                trj.Wait(CELL_IN);
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                HandleCOMException(e, trj);
            }
        }

        /// <summary>
        /// Goto the Device out of sequence.
        /// </summary>
        /// <param name="dev"></param>
        /// <param name="address">.</param>
        /// <param name="position">.</param>
        public void GotoDevice(IATBDevice dev, byte address, int position)
        {
            ISDRVTrajectory trj = dev as ISDRVTrajectory;

            try
            {
                // Readdresses the caller's device object before moving; the change persists after
                // the call.
                dev.SetAddress(address);
                trj.Goto(position, 0, 0, 0);
                trj.Wait(CELL_IN);
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                HandleCOMException(e, trj);
            }
        }

        /// <summary>
        /// Bloque l'execution jusqu'à ce qu'un axe ait fini son exécution ou après le temps mort.
        /// </summary>
        /// <param name="dev"></param>
        unsafe private void WaitAxis(ISDRVDevice dev, bool small = false, long timeout = MOT_TO, int interval = 100)
        {
            if (dev == null)
                throw new System.ArgumentException();

            SDRVStatus* pStat = (SDRVStatus*)dev.StatusPtr();

            DateTime startTime = DateTime.Now;
            do
            {
                System.Threading.Thread.Sleep(interval);
                dev.PingEx(0);
                if (timeout != 0)
                {
                    if ((DateTime.Now - startTime).TotalMilliseconds > timeout)
                        CreateError(ZalvariaDeviceInterceptor.E_TIMEOUT);
                }

                // In small mode, a low word of all ones in the position is treated as a locked
                // axis.
                if (small && CppCompat.LOWORD(pStat->Position) == 0xFFFF)
                    CreateError((int)CYErr.E_AXISLOCKED);

            } while (pStat->IsSeqBusy != 0 || pStat->IsTrjDone == 0);
        }

        /// <summary>
        /// Bloque l'execution jusqu'à ce qu'un axe ait fini son exécution ou après le temps mort.
        /// </summary>
        /// <param name="trj"></param>
        /// <param name="small"></param>
        /// <param name="timeout"></param>
        /// <param name="interval"></param>
        private void WaitAxis(ISDRVTrajectory trj, bool small = false, long timeout = MOT_TO, int interval = 100)
        {
            if (trj == null)
                throw new System.ArgumentException();

            this.WaitAxis(trj.Base(), small, timeout, interval);
        }

        /// <summary>
        /// Demande de déplacement d'un axe.
        /// </summary>
        /// <param name="trj"></param>
        /// <param name="small"></param>
        /// <param name="relative"></param>
        /// <param name="pos"></param>
        /// <param name="vel"></param>
        /// <param name="acc"></param>
        unsafe private void MoveAxis(ISDRVTrajectory trj, bool small, bool relative, int pos, short vel = 0, short acc = 0)
        {
            ISDRVDevice pDev = trj.Device();
            SDRVStatus* pStat = (SDRVStatus*)pDev.StatusPtr();

            pDev.PingEx(0);
            // For a relative move the target is pos plus the position read just after the ping.
            int absolutePos = relative ? pos + pStat->Position : pos;

            if (relative)
            {
                trj.Goto(absolutePos, vel, acc, 0);
            }
            else
            {
                trj.Goto(pos, vel, acc, 0);

            }

            if (small && CppCompat.LOWORD(pStat->Position) == 0xFFFF)
                CreateError((int)CYErr.E_AXISLOCKED);
        }

        #endregion

        /// <summary>
        /// Construit une exception parlant.
        /// </summary>
        /// <param name="errorCode"></param>
        private void CreateError(int errorCode)
        {
            string message;

            switch (errorCode)
            {
                case (int)CYAct.ACT_ABORT:
                    message = Messages.Operationcancelled;
                    break;
                case ZalvariaDeviceInterceptor.E_TIMEOUT:
                    message = Messages.Timeout;
                    break;
                case (int)CYErr.E_SENSORLOST:
                    message = Messages.SensorLost;
                    break;
                case (int)CYErr.E_AXISLOCKED:
                    message = Messages.AxisLocked;
                    break;
                case (int)CYErr.E_INOPSCAN:
                    message = Messages.InopScan;
                    break;
                case (int)CYErr.E_CENTERINGIMPOSSIBLE:
                    message = Messages.CenteringImpossible;
                    break;
                default:
                    message = "System error (ManagedAldetia.CreateError) " + errorCode;
                    break;
            }

            throw new COMException(message, errorCode);
        }

        /// <summary>
        /// Progress the particular treatment.
        /// </summary>
        /// <param name="pCallback"></param>
        private void Progress(ICYProgress pCallback)
        {
            // Any negative (FAILED) return from OnProgress aborts the operation as ACT_ABORT.
            if (pCallback != null && CppCompat.FAILED((HRESULT)pCallback.OnProgress()))
                CreateError((int)CYAct.ACT_ABORT);
        }

        /// <summary>
        /// Version spécialisée pour DecodeError en passant par Midatra et non Atblib.
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        private string DecodeError(COMException e)
        {
            var result = this.DecodeError(e.ErrorCode);
            // Codes this decoder doesn't know are passed on to the module-level decoder.
            if (result.StartsWith("System error"))
            {
                result = MidatraModules.Instance.DecodeError(e.ErrorCode);
            }
            return result;
        }

        private void HandleCOMException(COMException e, ISDRVTrajectory pRail, ISDRVTrajectory pTilt)
        {
            // An abort becomes AldetiaInterruptedException so callers can tell a cancel from a
            // hardware fault.
            if (e.ErrorCode == (int)CYAct.ACT_ABORT)
            {
                throw new Exceptions.AldetiaInterruptedException();
            }
            else if (e.ErrorCode == -2147211481 && (pRail is IZalvariaDevice || pTilt is IZalvariaDevice))
            {
                IZalvariaDevice railDevice = pRail as IZalvariaDevice;
                IZalvariaDevice tiltDevice = pTilt as IZalvariaDevice;
                if (railDevice != null && railDevice.LastCommandInError)
                {
                    if (railDevice.LastCommand == "Goto" || railDevice.LastCommand == "Step")
                    {
                        int targetPos = (int)railDevice.LastCommandArguments[0];
                        throw new DeviceException(railDevice, string.Format(railDevice.LastCommand == "Goto" ? Messages.Exception_DeplacementMoteurHorsCourse : Messages.Exception_MoteurStepsImpossible, railDevice.Address(), targetPos));
                    }
                }
                if (tiltDevice != null && tiltDevice.LastCommandInError)
                {
                    if (tiltDevice.LastCommand == "Goto" || tiltDevice.LastCommand == "Step")
                    {
                        int targetPos = (int)tiltDevice.LastCommandArguments[0];
                        throw new DeviceException(tiltDevice, string.Format(railDevice.LastCommand == "Goto" ? Messages.Exception_DeplacementMoteurHorsCourse : Messages.Exception_MoteurStepsImpossible, tiltDevice.Address(), targetPos));
                    }
                }
                throw new Exceptions.HardwareException(DecodeError(e));
            }
            else
            {
                throw new Exceptions.HardwareException(DecodeError(e));
            }
        }

        /// <summary>
        /// Single-axis version of the handler above; it always throws.
        /// </summary>
        private void HandleCOMException(COMException e, ISDRVTrajectory pDev)
        {
            if (e.ErrorCode == (int)CYAct.ACT_ABORT)
            {
                throw new Exceptions.AldetiaInterruptedException();
            }
            else if (e.ErrorCode == -2147211481 && pDev is IZalvariaDevice)
            {
                IZalvariaDevice pZalvariaDev = pDev as IZalvariaDevice;
                if (pZalvariaDev != null && pZalvariaDev.LastCommandInError)
                {
                    if (pZalvariaDev.LastCommand == "Goto" || pZalvariaDev.LastCommand == "Step")
                    {
                        int targetPos = (int)pZalvariaDev.LastCommandArguments[0];
                        throw new DeviceException(pZalvariaDev, string.Format(pZalvariaDev.LastCommand == "Goto" ? Messages.Exception_DeplacementMoteurHorsCourse : Messages.Exception_MoteurStepsImpossible, pZalvariaDev.Address(), targetPos));
                    }
                }
                throw new Exceptions.HardwareException(DecodeError(e));
            }
            else
            {
                throw new Exceptions.HardwareException(DecodeError(e));
            }
        }
    }
}
