/*
 * Drives the whole set of laser heads over one serial link, as a singleton whose constructor loads
 * the MidaTra module dependencies. Heads are registered by rail address in TetesMap. Start loads
 * calibration and linearization data, opens the link through Reconnect and OpenCommunication, runs
 * the three-stage head initialization, sends present heads to calibration and then enables
 * MonitorAll. Targets are set per head (MoveTo, calibration), and RunControl then polls each
 * mobile head's closed-loop step until all report finished. Shutdown parks online heads and calls
 * Stop, which disconnects and marks every head offline.
 */
using log4net;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using WelviMex.BObjects;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using WelviMex.Services;
using WelviMex.TPS;
using MidaTra;
using MidaTra.Exceptions;

namespace WelviMex.Hardware
{
    /// <summary>
    /// Factory creating hit axis islands:
    /// - instantiates the leaves corresponding to minimal configurations XY, XZ and YZ,
    /// organizing them in islands
    /// - organizes these islands in the systems XYZ, XYZE, XYZEM and X2YZEM
    /// 
    /// This factory class creates an object corresponding to any of the supported axis configurations
    ///  
    /// </summary>
    public class HitSystem : IHitSystem
    {
        private static readonly ILog Log = LogManager.GetLogger(typeof(HitSystem));

        private static IHitSystem _instance;

        /// <summary>
        /// The initializer runs once, when the type is initialized, so Instance always holds the
        /// first HitSystem created; the constructor is private, so no other instance is made here.
        /// </summary>
        public static IHitSystem Instance { get; } = _instance ?? (_instance = new HitSystem());

        /// <summary>
        /// Name of the connected port, set by OpenCommunication or by Configure(32, …) and cleared
        /// by Stop.
        /// </summary>
        public string ComPort { get; private set; }

        /// <summary>
        /// Connection timeout passed to every MidaTra Connect call; Configure(30, …) changes it, so
        /// only connections opened afterwards use the new value.
        /// </summary>
        private int _comTimeout = 200;

        /// <summary>
        /// Heads keyed by rail address; the init, calibration, laser, shutdown and monitoring loops
        /// all read this map.
        /// </summary>
        public IDictionary<int, ILaserHead> TetesMap { get; } = new Dictionary<int, ILaserHead>();

        /// <summary>
        /// Per-axis head lists, filled only by InitialisationAxesIEC61217 from each head's
        /// IEC61217Axe.
        /// </summary>
        public IList<ILaserHead> TetesX { get; } = new List<ILaserHead>();
        public IList<ILaserHead> TetesY { get; } = new List<ILaserHead>();
        public IList<ILaserHead> TetesZ { get; } = new List<ILaserHead>();

        public IList<ITpsSource> TpsSources { get; } = new List<ITpsSource>();

        public string CoordinateSystem { get; set; } = "XYZ";

        private HitSystem()
        {
            MidatraModules.Instance.LoadDependencies(GlobalConfiguration.Instance.UseAtbLibFake, GlobalConfiguration.Instance.SmartProxy);
        }

        /// <summary>
        /// Builds a new list on every read, so callers get a snapshot of the heads online at that
        /// moment; TetesCalibrableAuto filters that snapshot further.
        /// </summary>
        public IList<ILaserHead> TetesOnline => TetesMap.Values.Where(t => t.OnLine).ToList();

        public IList<ILaserHead> TetesCalibrableAuto => TetesOnline.Where(t => t.IsCalibrableAuto).ToList();

        public bool IsOnline { get; private set; }

        /// <summary>
        /// Stays false until Start completes, so MonitorAll does nothing during connection and
        /// initialization.
        /// </summary>
        private bool EnableMonitoring { get; set; }

        public void AddTete(ILaserHead laserHead)
        {
            // Dictionary.Add throws ArgumentException when a head with the same RailAdr is already
            // registered, so each rail address holds one head.
            TetesMap.Add(laserHead.RailAdr, laserHead);
        }

        /// <summary>
        /// A configured PortCom is connected directly with no catch, so its failure reaches the
        /// caller. Otherwise each FTDI device's Device Parameters key is read from the registry and
        /// its PortName tried in turn. Failures there are swallowed, and the loop stops at the
        /// first success because it checks IsOnline.
        /// </summary>
        private void OpenCommunication()
        {
            if (GlobalConfiguration.Instance.PortCom != null)
            {
                ComPort = GlobalConfiguration.Instance.PortCom;
                MidatraModules.Instance.Connect(ComPort, _comTimeout);
                IsOnline = true;
                return;
            }

            using var enumroot = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Enum\FTDIBUS");
            string displayname = "undefined";
            if (enumroot != null && enumroot.SubKeyCount > 0)
                for (int icount = 0; !IsOnline && icount < enumroot.SubKeyCount; icount++)
                {
                    using var subkey = enumroot.OpenSubKey(enumroot.GetSubKeyNames()[icount] + @"\0000\Device Parameters");
                    if (subkey?.GetValue("PortName") != null)
                    {
                        displayname = subkey.GetValue("PortName").ToString();
                        try
                        {
                            MidatraModules.Instance.Connect(displayname, _comTimeout);
                            ComPort = displayname;
                            IsOnline = true;
                            Log.Info("Connected on " + displayname);
                        }
                        catch (Exception)
                        { }
                    }
                }

            // When no scanned port connected, one last Connect is made outside any catch with the
            // last port name seen, or "undefined" when none was found, so any exception it raises
            // reaches Reconnect; IsOnline is not set by this call.
            if (!IsOnline)
                MidatraModules.Instance.Connect(displayname, _comTimeout);
        }

        /// <summary>
        /// Runs stages 0, 1 and 2 of Initialization, and every head gets stage n before any head
        /// gets stage n+1. Progress is split evenly over heads × 3 steps: with 4 heads coef =
        /// 100/4/3 ≈ 8.33, and the twelfth step reaches 100. A failing head still advances
        /// progress. A HardwareException is dropped silently and other exceptions are only logged,
        /// so one head does not stop the rest. It ends by driving present heads to calibration.
        /// </summary>
        private void Initialisation(ICollection<ILaserHead> tetes, bool skiphoming, ProgressDelegate progress = null)
        {
            double progressValue = 0;
            // With an empty collection coef becomes infinite, but the loop body never runs, so no
            // progress is reported.
            double coef = 100D / tetes.Count / 3d;
            for (int Etape = 0; Etape < 3; Etape++)
            {
                foreach (var tete in tetes)
                {
                    try
                    {
                        tete.Initialization(Etape, skiphoming);
                        if (Etape == 0)
                            Thread.Sleep(250); // wait for vibration stop
                    }
                    catch (HardwareException) { }
                    catch (Exception exc)
                    {
                        Log.Error(exc.Message);
                    }

                    progressValue += coef;
                    progress?.Invoke((int)progressValue);
                }
            }
            GoToCalibration(tetes);
        }

        /// <summary>
        /// Reuses the full three-stage initialization and calibration move for a single head;
        /// skiphmg is passed through as the skip-homing flag.
        /// </summary>
        public void ReInitialisationTete(ProgressDelegate progress, ILaserHead laserHead, bool skiphmg = false)
        {
            Log.Warn($"<<< {laserHead.TypeTete} reinitialization, homing={!skiphmg}");
            ICollection<ILaserHead> heads = new List<ILaserHead> { laserHead };
            Initialisation(heads, skiphmg, progress);
            Log.Info(laserHead.TypeTete + " reinitialized >>>");
        }

        /// <summary>
        /// Rebuilds the three axis lists from scratch; HeadXM heads are left out, and heads whose
        /// axis is not X, Y or Z land in no list.
        /// </summary>
        public void InitialisationAxesIEC61217()
        {
            TetesX.Clear();
            TetesY.Clear();
            TetesZ.Clear();
            foreach (var tete in TetesMap.Values.Where(t => !(t is HeadXM)))
            {
                switch (tete.IEC61217Axe)
                {
                    case AxeEnum.X:
                        TetesX.Add(tete);
                        break;
                    case AxeEnum.Y:
                        TetesY.Add(tete);
                        break;
                    case AxeEnum.Z:
                        TetesZ.Add(tete);
                        break;
                }
            }
        }

        /// <summary>
        /// Parking happens before Stop, because Stop closes the MidaTra connection.
        /// </summary>
        public void Shutdown()
        {
            foreach (var tete in TetesOnline)
                tete.Park();

            Stop();
        }

        public void AddTpsSource(ITpsSource source)
        {
            TpsSources.Add(source);
        }

        /// <summary>
        /// Each pass calls runClosedLoopControl on every mobile head. The &amp;= does not
        /// short-circuit, so all heads are stepped even after one returns false. The pass then
        /// spins for at least 100 ms with DoEvents, so the UI keeps processing messages. The method
        /// returns only after a pass in which every mobile head returned true, and non-mobile heads
        /// are never stepped.
        /// </summary>
        private static void RunControl(IList<ILaserHead> headList)
        {
            bool bFinished;
            do
            {
                var timestart = DateTime.Now;
                bFinished = true;
                foreach (var head in headList.Where(h => h.IsMobile))
                {
                    bFinished &= head.runClosedLoopControl();
                }
                while ((DateTime.Now - timestart).TotalMilliseconds < (100))
                    Application.DoEvents();
            } while (!bFinished);
        }

        public void RunControl()
        {
            RunControl(TetesOnline);
        }

        /// <summary>
        /// Only sets targets on mobile online heads; nothing here moves them. Each head that
        /// rejects the position adds an Exception_PosHorsLimite message naming its TypeTete, so an
        /// empty list means every target was accepted.
        /// </summary>
        public List<string> MoveTo(Position iecPosition)
        {
            List<string> errorTypeList = new List<string>();
            foreach (var tete in TetesOnline.Where(h => h.IsMobile))
            {
                if (!tete.SetTranslationAxisTarget(iecPosition))
                    errorTypeList.Add(String.Format(Messages.Exception_PosHorsLimite, tete.TypeTete));
            }
            
            return errorTypeList;
        }

        /// <summary>
        /// Parameter 30 sets the connection timeout and 32 sets ComPort, e.g. (32, "3") gives
        /// "com3"; non-numeric values and any other id are ignored.
        /// </summary>
        public void Configure(int idpar, string strpar)
        {
            int val;

            if (idpar == 30)
            {
                if (Int32.TryParse(strpar, out val))
                    _comTimeout = val;
            }
            else if (idpar == 32)
            {
                if (Int32.TryParse(strpar, out val))
                    ComPort = "com" + val;
            }
        }

        /// <summary>
        /// Heads without PresenceTete are skipped. Each present head gets its calibration targets
        /// first, then RunControl waits on this subset only, whether or not those heads are online.
        /// </summary>
        private void GoToCalibration(ICollection<ILaserHead> tetes)
        {
            Application.DoEvents();
            var activeHeads = tetes.Where(h => h.PresenceTete).ToList();
            foreach (var head in activeHeads)
                head.SetAllAxisTargetToCalibration();
            RunControl(activeHeads);
        }

        public void GoToCalibration()
        {
            GoToCalibration(TetesMap.Values);
        }

        /// <summary>
        /// For each present head, the laser is reset to its initial colour, and that colour picks
        /// the dictionary: ROUGE uses calibrationRouges, any other colour calibrationVertes. A head
        /// missing from the chosen dictionary goes back to its current calibration.
        /// </summary>
        public void GotoNewCalibration(IDictionary<ILaserHead, Calibration> calibrationRouges, IDictionary<ILaserHead, Calibration> calibrationVertes)
        {
            foreach (var tete in TetesMap.Values.Where(t => t.PresenceTete))
            {
                tete.LaserActif = tete.LaserActifInitial;
                var dict = tete.LaserActif == CouleurLaser.ROUGE ? calibrationRouges : calibrationVertes;
                tete.GoToCalibration((dict.ContainsKey(tete) ? dict[tete] : tete.GetCalibrationCourante()), null);
            }
        }

        /// <summary>
        /// Sets LaserActif to 0 on online heads only; SwitchAllLaserToInitialColor reverses this.
        /// </summary>
        public void SwitchOffAllLaser()
        {
            foreach (var tete in TetesMap.Values.Where(t => t.OnLine))
            {
                tete.LaserActif = 0;
            }
        }

        /// <summary>
        /// After restoring colours, GoToCalibration moves every present head, online or not, and
        /// blocks in RunControl until they finish.
        /// </summary>
        public void SwitchAllLaserToInitialColor()
        {
            foreach (var tete in TetesMap.Values.Where(t => t.OnLine))
            {
                tete.LaserActif = tete.LaserActifInitial;
            }
            GoToCalibration();
        }

        /// <summary>
        /// Head.HeadStatusChangeSystemEvent is a static event, so the handler stays attached until
        /// RemoveHeadStatusChangeHandler is called with the same delegate.
        /// </summary>
        public void AddHeadStatusChangeHandler(StatutTeteChangeEventHandler displayHandler)
        {
            Head.HeadStatusChangeSystemEvent += displayHandler;
        }

        public void RemoveHeadStatusChangeHandler(StatutTeteChangeEventHandler displayHandler)
        {
            Head.HeadStatusChangeSystemEvent -= displayHandler;
        }

        /// <summary>
        /// Reloads the linearization table of each registered head; Start calls it after the
        /// calibration service has loaded its data.
        /// </summary>
        public void ChargementEtalonnage()
        {
            foreach (var tet in Instance.TetesMap.Values)
            {
                tet.AxisLinearization.Chargement();
            }
        }

        /// <summary>
        /// The order matters: calibration and linearization data are loaded before connecting, the
        /// connection comes before initialization, and monitoring is enabled last. A
        /// DeviceOfflineException escaping initialization is swallowed, so Start still finishes and
        /// enables monitoring. Connection errors from Reconnect are not caught here.
        /// </summary>
        public void Start(ProgressDelegate progressDelegate, bool skipHoming = true, bool dothrow = false)
        {
            Log.Info("<<< System initialization");

            ServiceFactory.Instance.GetCalibrationService().ChargementCalibration();
            ChargementEtalonnage();

            Reconnect(progressDelegate, skipHoming, dothrow);

            try
            {
                Initialisation(TetesMap.Values, skipHoming, progressDelegate);
            }
            catch (DeviceOfflineException)
            {
            }

            EnableMonitoring = true;
            Log.Info("System initialized >>>");
        }

        /// <summary>
        /// With dothrow, one attempt is made and any exception goes straight to the caller.
        /// Otherwise each failure is logged and shown in a Retry/Cancel box. Retry loops; anything
        /// else rethrows the original exception, so the method returns only when connected or by
        /// throwing.
        /// </summary>
        public void Reconnect(ProgressDelegate progressDelegate, bool skipHoming = true, bool dothrow = false)
        {
            bool connected = false;
            if (dothrow)
            {
                OpenCommunication();
                return;
            }
            while (!connected)
            {
                try
                {
                    OpenCommunication();
                    connected = true;
                }
                catch (Exception ex)
                {
                    Log.Error($"HitSystem.Reconnect: {ex}");
                    var result = MessageBox.Show(ex.Message, "", MessageBoxButtons.RetryCancel);
                    if (result != DialogResult.Retry)
                        throw;
                }
            }
        }

        /// <summary>
        /// Does nothing when already offline, so a second call has no effect; otherwise IsOnline is
        /// cleared first, then the link is closed, ComPort reset and every registered head marked
        /// Offline.
        /// </summary>
        public void Stop()
        {
            if (IsOnline)
            {
                IsOnline = false;
                MidatraModules.Instance.Disconnect();
                ComPort = null;
                foreach (var tete in TetesMap.Values)
                {
                    tete.StatutTete = StatutTeteEnum.Offline;
                }
            }
        }

        /// <summary>
        /// Polls every registered head, not only the online ones, but only after Start has enabled
        /// monitoring and while the link is open.
        /// </summary>
        public void MonitorAll()
        {
            if (IsOnline && EnableMonitoring)
            {
                foreach (var tete in TetesMap.Values)
                {
                    tete.Monitor();
                }
            }
        }
    }
}
