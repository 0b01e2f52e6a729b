/*
 * Saves and reloads per-head laser calibration values in a semicolon-separated text file in the
 * configuration folder, and runs laser-plane calibration and checks through PlaneCalibrator.
 * Saving writes six lines per head, keyed by rail address. Loading applies each line to the
 * matching head in HitSystem's map and warns the user when nothing usable was read. A phantom-cell
 * path centers three cells with the rail motor, fits a line to sensor readings to find each cell
 * crossing, turns the offsets into rotation and tilt errors, and turns motors to correct them.
 * ScanProgress and AttenteDisponibiliteProgress adapt the caller's progress delegate, which
 * returns true to ask for an abort, into the callbacks the hardware layer expects.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using ATBLib;
using WelviMex.Hardware;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using MidaTra;
using MidaTra.AldetiaRewrite;
using MidaTra.Exceptions;
using static System.Math;
using log4net;
using System.Threading;

namespace WelviMex.Services.Impl
{
    /// <summary>
    /// Service de calibration des executables ALDETIA
    /// </summary>
    class CalibrationService : ICalibrationService 
    {
        /// <summary>
        /// Each saved line is rail address, tag and integer value joined by semicolons. Tags
        /// starting with r map to RedCalibration and tags starting with v map to GreenCalibration,
        /// matching the switch in ConfigurationValeursCalibration.
        /// </summary>
        private const string RX_FORMAT = "{0};rx;{1}";
        private const string RTILT_FORMAT = "{0};rtilt;{1}";
        private const string RROT_FORMAT = "{0};rrot;{1}";
        private const string VX_FORMAT = "{0};vx;{1}";
        private const string VTILT_FORMAT = "{0};vtilt;{1}";
        private const string VROT_FORMAT = "{0};vrot;{1}";
        /// <summary>
        /// Set once in the constructor from the configuration service; CalibrationFullName is this
        /// folder combined with CALIBRATION_FILE.
        /// </summary>
        private readonly string CalibrationPath;
        private readonly string CalibrationFullName;
        private const string CALIBRATION_FILE = "LASERSCalibration.cfg";
        /// <summary>
        /// In CellScan, the number of consecutive failed sensor reads allowed before the scan
        /// throws; a good read resets the counter.
        /// </summary>
        private const int MAX_CALIB_ITERATION = 10;
        /// <summary>
        /// Only readings whose absolute value is below this enter the first regression pass, which
        /// keeps points close to the cell's zero crossing.
        /// </summary>
        private const int MAX_VALUE_FOR_REGRESSION = 750;
        /// <summary>
        /// Multiplied by TranslationScale to give half the scan width in steps. For example, a
        /// scale of 1000 gives 800 steps on each side of the start.
        /// </summary>
        private const double HALF_SCAN_LNG = 0.8;
        /// <summary>
        /// Non-XM heads first move this many extra TranslationScale units past the scan start,
        /// pause BLASH_PAUSE milliseconds, then come back, so the scan start is reached while
        /// moving forward.
        /// </summary>
        private const int BLASH_LNG = 2;
        private const int BLASH_PAUSE = 300;
        private static readonly ILog log = LogManager.GetLogger(typeof (CalibrationService));
        /// <summary>
        /// True only after a complete read or a written head; PsdCalibrateLaserPlane uses it to
        /// decide whether to send the head to its stored calibration first.
        /// </summary>
        public bool CalibrationFileFound { get; private set; }
        /// <summary>
        /// When true, loading shows no message box, and the flag is also passed on to the
        /// PlaneCalibrator.
        /// </summary>
        public bool disableUserInteraction { get; set; }
       



        /// <summary>
        /// Construit une instance d'objet
        /// </summary>
        public CalibrationService()
        {
            // Starts false until a load or save succeeds. The configuration service must be
            // available from ServiceFactory at construction time.
            CalibrationFileFound = false;
            CalibrationPath = ServiceFactory.Instance.GetConfigurationService().ConfigFilePath;
            CalibrationFullName = Path.Combine(CalibrationPath, CALIBRATION_FILE);
        }
        /// <summary>
        /// Progress adapter passed to the hardware layer during cell centering and scanning; it
        /// keeps one context with the cell number across calls.
        /// </summary>
        private class ScanProgress : ICYProgress
        {
            /// <summary>
            /// Returned from OnProgress when the user's delegate asks to stop, instead of S_OK.
            /// </summary>
            private const int E_ABORT = unchecked((int)0x80004004);
            private readonly ManagedAldetia aldetia;
            private ILaserHead _laserHead;
            private CalibrationProgressDelegate progress;
            private readonly int ProgressDelay = 250;
            private CalibrationProgressContext cpContext = new CalibrationProgressContext();
            /// <summary>
            /// Set ten seconds in the past so the first OnProgress call reports at once instead of
            /// waiting out the 250 ms delay.
            /// </summary>
            private DateTime lastProgress = DateTime.Now.Subtract(new TimeSpan(0,0,10));
            public ScanProgress(ManagedAldetia aldetia, ILaserHead laserHead, CalibrationProgressDelegate progress, int pcell)
            {
                this.progress = progress;
                this.aldetia = aldetia;
                this._laserHead = laserHead;
                cpContext.Ncell = pcell;
            }

            /// <summary>
            /// This constructor leaves aldetia and the head null, so an instance built with it must
            /// only be used through OnProgressEX.
            /// </summary>
            public ScanProgress(CalibrationProgressDelegate progress)
            {
                this.progress = progress;
            }

            /// <summary>
            /// Sends text through the delegate. A true result throws InterruptedException, which
            /// unwinds the whole alignment rather than just the current step.
            /// </summary>
            public void OnProgressEX(string mes)
            {
                cpContext.Fil = mes;
                if (progress(ref cpContext))
                {
                    throw new InterruptedException();
                }

            }

            /// <summary>
            /// Throttled: a call within 250 ms of the last report does nothing and returns S_OK.
            /// Otherwise it records the cell status, the sensor value and the motor positions.
            /// Aborts are signalled through the return code rather than an exception. It needs the
            /// constructor that sets aldetia and the head.
            /// </summary>
            public int OnProgress()
            {
                if ((DateTime.Now - lastProgress).TotalMilliseconds > ProgressDelay)
                {
                    lastProgress = DateTime.Now;
                    cpContext.CyAlignStatus.Set(0, cpContext.Ncell, aldetia.IsCellOK(), aldetia.GetCellFiltered());
                    FillCpContext(_laserHead, ref cpContext);
                    if (progress(ref cpContext)) return E_ABORT;
                }
                return (int)HRESULT.S_OK;
            }
        }

       

        /// <summary>
        /// Copies the three motor positions into the context. Fil is overwritten with mes, which is
        /// empty by default, so a status-only update does not repeat the last text.
        /// </summary>
        private static void FillCpContext(ILaserHead laserHead, ref CalibrationProgressContext cpContext, string mes="")
        {
            cpContext.PosMoteur1 = laserHead.XFromEncoderRounded;
            cpContext.PosMoteur2 = laserHead.TiltFromMotor;
            cpContext.PosMoteur3 = laserHead.RotationFromMotor;
            cpContext.Fil = mes;
        }

        /// <summary>
        /// Enregistre la configuration en cours des LASERS dans le fichier de calibration
        /// </summary>
        public bool EnregistreCalibration(ICollection<ILaserHead> listTeteSysteme)
        {
            // The existing file is backed up before it is overwritten; a backup failure is only
            // logged and the save goes on.
            if (File.Exists(CalibrationFullName))
            {
                try
                {
                    ZalvariaUtil.Tools.BackupFile(CalibrationPath, CALIBRATION_FILE);
                }
                catch (Exception e)
                {
                    log.Error(e);
                }
            }
            // File.Create truncates the file. If a head fails partway, the file keeps only the
            // lines written so far and the method returns false.
            using (var fileStream = File.Create(CalibrationFullName))
            {
                using (var sw = new StreamWriter(fileStream))
                {
                    // Writes six lines per head in a fixed order. For example, a head on rail 3
                    // with red X 120 writes "3;rx;120". InvariantCulture keeps locale separators
                    // out of the numbers.
                    foreach (ILaserHead head in listTeteSysteme)
                    {
                        try
                        {
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, RX_FORMAT, head.RailAdr, head.RedCalibration.X));
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, RTILT_FORMAT, head.RailAdr, head.RedCalibration.Tilt));
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, RROT_FORMAT, head.RailAdr, head.RedCalibration.Rotation));
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, VX_FORMAT, head.RailAdr, head.GreenCalibration.X));
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, VTILT_FORMAT, head.RailAdr, head.GreenCalibration.Tilt));
                            sw.WriteLine(string.Format(CultureInfo.InvariantCulture, VROT_FORMAT, head.RailAdr, head.GreenCalibration.Rotation));
                            // Set after each head is written and left true even if a later head
                            // fails.
                            CalibrationFileFound = true;
                        }
                        catch (Exception ex)
                        {
                            log.ErrorFormat("Probleme d'écriture dans le fichier de calibration : {0}", ex.Message);
                            return false;
                        }
                        log.DebugFormat("{0} - Enregistrement de la calibration reussi !", head.TypeTete);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Charge la derniere configuration de calibration enregistrée
        /// </summary>
        public void ChargementCalibration()
        {
            // Defaults to the empty-file message; a parsing exception replaces it with that
            // exception's text.
            var errorMsg = Messages.Err_CalibFileVoid;
            var nrLines = 0;
            if (File.Exists(CalibrationFullName))
            {
                // Reset before reading so that a failed or partial read leaves it false. If the
                // file is absent, the flag keeps its previous value.
                CalibrationFileFound = false;
                using (var sr = new StreamReader(CalibrationFullName))
                {
                    try
                    {
                        // The first bad line throws and stops the loop. Values from earlier lines
                        // have already been applied to the heads and are not rolled back.
                        for (var line = sr.ReadLine(); line!=null; line= sr.ReadLine())
                        {
                            var lineParts = line.Split(';');
                            ConfigurationValeursCalibration(lineParts);
                            nrLines++;
                        }
                        CalibrationFileFound = true;
                    }
                    catch (Exception ex)
                    {
                        errorMsg = ex.Message;
                    }
                }
            }
            // Nested condition: the warning appears only when interaction is allowed and the file
            // was absent, failed to parse, or had no lines.
            if (!disableUserInteraction)
            if (!CalibrationFileFound || nrLines == 0)
            {
                log.ErrorFormat("LASERSCalibration.cfg is corrupted or absent");
                // The message is the specific error followed by the must-calibrate text, shown as
                // a warning with OK only and the DefaultDesktopOnly option.
                MessageBox.Show(errorMsg + "\n\n" + Messages.Err_MustCalibrate,
                    "",
                MessageBoxButtons.OK,
                    MessageBoxIcon.Warning,
                    MessageBoxDefaultButton.Button1,
                    MessageBoxOptions.DefaultDesktopOnly
                );
            }
        }

        /// <summary>
        /// classe les valeurs de calibration
        /// </summary>
        /// <param name="champ">: tableau qui contient les valeurs lues</param>
        private static void ConfigurationValeursCalibration(string[] champ)
        {
            // A line must split into exactly three fields. For example, "3;rx;120" gives address
            // 3, tag rx and value 120, while "3;rx;12.5" fails integer conversion and is rethrown
            // as CalibrationException.
            if (champ.Length != 3)
            {
                throw new CalibrationException(Messages.Exception_ForFicCalInc);
            }
            try
            {
                var addr = Convert.ToInt32(champ[0], CultureInfo.InvariantCulture);
                var value = Convert.ToInt32(champ[2], CultureInfo.InvariantCulture);
                // The rail address is the key into HitSystem's head map; the tag selects which of
                // the six calibration values receives the integer.
                if (HitSystem.Instance.TetesMap.ContainsKey(addr))
                {
                    var tsys = HitSystem.Instance.TetesMap[addr];
                    switch (champ[1])
                    {
                        case "rx":
                            tsys.RedCalibration.X = value;
                            break;
                        case "rtilt":
                            tsys.RedCalibration.Tilt = value;
                            break;
                        case "rrot":
                            tsys.RedCalibration.Rotation = value;
                            break;
                        case "vx":
                            tsys.GreenCalibration.X = value;
                            break;
                        case "vtilt":
                            tsys.GreenCalibration.Tilt = value;
                            break;
                        case "vrot":
                            tsys.GreenCalibration.Rotation = value;
                            break;
                        default:
                            // An unknown tag rejects the whole file; the CalibrationException
                            // passes out unchanged because only format and overflow errors are
                            // caught below.
                            log.WarnFormat("The LASERSCalibration.cfg file contains an unknown tag : " + champ[1]);
                            throw new CalibrationException(Messages.Exception_ForFicCalInc);
                    }
                }
                else
                {
                    // A line for address 1 with no head there is skipped silently; any other
                    // address without a head rejects the file.
                    if (addr != 1)
                    {
                        log.ErrorFormat("The LASERSCalibration.cfg file contains a line for an absent head : {0}",           
                            addr);
                        throw new CalibrationException(Messages.Exception_ForFicCalInc);
                    }

                }
            }
            catch (FormatException fe)
            {
                // Format and overflow errors from Convert are logged and wrapped with the original
                // exception as inner, so callers see one exception type for a bad file.
                log.ErrorFormat("ConfigurationValeursCalibration: {0}", fe.Message);
                throw new CalibrationException(Messages.Exception_ForFicCalInc, fe);
            }
            catch (OverflowException oe)
            {
                log.ErrorFormat("ConfigurationValeursCalibration: {0}", oe.Message);
                throw new CalibrationException(Messages.Exception_ForFicCalInc, oe);
            }
        }

        /// <summary>
        /// Align les cellules fantomes
        /// </summary>
        /// <param name="laserHead">: Type de la tete à aligner</param>
        /// <param name="cyConfigList"></param>
        /// <param name="couleur">: couleur de la tete</param>
        public Calibration AlignCellulesFantome(
            ILaserHead laserHead,
            IList<PhantomConfig> cyConfigList,
            byte couleur,
            CalibrationProgressDelegate progress,
            bool pCoarse)
        {
            // Delegates to PsdCalibrateLaserPlane with only the head, colour and progress
            // delegate.
            return PsdCalibrateLaserPlane(laserHead, couleur, progress);            
        }


        public IDictionary<int, double> checkCalibration(
            ILaserHead laserHead,
            IList<PhantomConfig> cyConfigList,
            byte couleur,
            CalibrationProgressDelegate progress) 
        {
            // Checks the plane without translation and returns the map produced by
            // PlaneCalibrator.Check.
            return PsdCheckLaserPlane(laserHead, couleur, false, progress);
        }

        /// <summary>
        /// Triggers three sensors: both cells of the first config and one cell of the second. When
        /// the second config's Channel2 equals a first-config cell, its Channel1 is used instead.
        /// For example, first cells 4 and 5 with second cells 6 and 4 trigger 4, 5 and 6.
        /// </summary>
        public void LightPhantomCells(ILaserHead laserHead, IList<PhantomConfig> cyConfigList)
        {
            // allumer les diodes des cellules du fantome
            // cyconfig[0] = x ,cyconfig[1]=tilt

            bool split = cyConfigList[1].Channel2 == cyConfigList[0].Channel1 || cyConfigList[1].Channel2 == cyConfigList[0].Channel2;

            var aldetia = MidatraModules.AldetiaRewrite;
            aldetia.TrigThreeSensors(
                cyConfigList[0].Channel1
                ,
                cyConfigList[0].Channel2
                ,
                split ? cyConfigList[1].Channel1 : cyConfigList[1].Channel2);
        }

        /// <summary>
        /// One alignment iteration. It scans the three cells, computes rotation and tilt errors,
        /// and turns the motors when the combined error exceeds the tolerance. It returns true when
        /// motors were moved and writes the midpoint of the first two cells to xpos. An ncyc of 0
        /// also prints a head and colour header.
        /// </summary>
        private bool AlignCellulesFantomeInternal(
            ILaserHead laserHead,
            IList<PhantomConfig> cyConfigList,
            byte couleur,
            CalibrationProgressDelegate progress,
            ref double xpos,
            int ncyc,
            bool pCoarse)
        {
            var aldetia = MidatraModules.AldetiaRewrite;
            var scanProgress = new ScanProgress(progress);
            if (ncyc == 0)
            {
                scanProgress.OnProgressEX(Environment.NewLine + laserHead.TypeTete + " " + ((couleur & CouleurLaser.ROUGE) != 0 ? Messages.CouleurLaser_Rou : Messages.CouleurLaser_Ver) + Environment.NewLine);
            }
            scanProgress.OnProgressEX(string.Format("Iteration {0} - ", ncyc + 1 ));
            var isXM = laserHead is HeadXM;
            var needsMoving = false;
            var p0 = 0.0;
            var p1 = 0.0;
            double p2 = 0;
            var firstCell = cyConfigList[0].Channel1;
            var secondCell = cyConfigList[0].Channel2;
            var splitRail = (cyConfigList[1].Channel2 == firstCell || cyConfigList[1].Channel2 == secondCell);
            // scan the diodes
            ScanCellulesFantomeInternal(laserHead, cyConfigList, progress, ref p0, ref p1, ref p2, pCoarse);
            // Midpoint of the first pair. For example, p0 1000 and p1 1200 give 1100.
            xpos = (p0 + p1) / 2;
            double roofx;
            // roofx is whichever of p0 and p1 belongs to the cell shared with the second config.
            // The comparison uses Channel2 on a split rail and Channel1 otherwise, matching the
            // cell LightPhantomCells and the scan chose.
            if (splitRail)
            {
                roofx = cyConfigList[1].Channel2 == cyConfigList[0].Channel1 ? p0 : p1;
            }
            else
            {
                roofx = cyConfigList[1].Channel1 == cyConfigList[0].Channel1 ? p0 : p1;
            }
            // Each axis's raw offset is scaled by the other config's CellDeport over CellsDist and
            // subtracted from the other axis, so one error is not counted in the other.
            var scaledYCorr = (roofx - p2) / cyConfigList[1].CellsDist * cyConfigList[0].CellDeport;
            var scaledXcorr = (p0 - p1) / cyConfigList[0].CellsDist * cyConfigList[1].CellDeport;
            // Offsets in encoder units are divided by the cell spacing times XScale and turned
            // into angles with Atan; InvertedX flips the sign. For example, p0−p1=50, no
            // correction, CellsDist 100 and XScale 10 give atan(0.05) ≈ 2.86°.
            var rotErr = (laserHead.InvertedX?-1:+1)*Atan((p0 - p1 - scaledYCorr) / (cyConfigList[0].CellsDist * laserHead.XScale));
            var tiltErr = (laserHead.InvertedX ? -1 : +1) * Atan((roofx - p2 - scaledXcorr) / (cyConfigList[1].CellsDist * laserHead.XScale));
            // Combined error in radians; AngleTolerance is in degrees and is converted before the
            // comparison. For example, rot 0.03 and tilt 0.04 give 0.05 rad ≈ 2.86°.
            var totalErr = Sqrt(rotErr * rotErr + tiltErr * tiltErr);
            scanProgress.OnProgressEX(string.Format("  PHANTOM Rot  {0,7:0.000}°        Res {1:0.000}°", rotErr * 180 / PI, totalErr * 180 / PI) + Environment.NewLine);
            scanProgress.OnProgressEX(string.Format("          Tilt {0,7:0.000}°", tiltErr * 180 / PI) + Environment.NewLine);
            if (totalErr > cyConfigList[0].CommonConfig.AngleTolerance * PI / 180)
            {
                needsMoving = true;

                // Rotates the phantom error vector by the laser yaw into head axes. Yaw 0 leaves
                // both errors unchanged; yaw 90° gives feedbackRot = tiltErr and feedbackTilt =
                // −rotErr.
                var angleLaser = cyConfigList[0].LaserYaw * PI / 180;
                var feedbackRot = rotErr * Cos(angleLaser) + tiltErr * Sin(angleLaser);
                var feedbackTilt = -rotErr*Sin(angleLaser) + tiltErr*Cos(angleLaser);
                if (splitRail)
                {
                    feedbackTilt = -feedbackTilt;
                }
                // Angle times RotationScale, rounded to whole steps. For example, a scale of 2000
                // and 0.01 rad give 20 steps.
                var stepsRot = (int)Round(laserHead.RotationScale * feedbackRot );
                scanProgress.OnProgressEX(string.Format("  HIT     Rot  {0,7:0.000}°        {1,5} Steps", feedbackRot * 180 / PI, stepsRot) + Environment.NewLine);
                var stepsTilt = (int)Round(laserHead.TiltScale * feedbackTilt );
                // Tilt sign rules: an XM head-to-tail head flips when not inverted, and any other
                // head flips when InvertedX is set.
                if (isXM && laserHead.HeadToTail)
                {
                    if (!laserHead.InvertedX)
                    {
                        stepsTilt = -stepsTilt;
                    }
                }
                else if (laserHead.InvertedX) stepsTilt = -stepsTilt;
                scanProgress.OnProgressEX(string.Format("          Tilt {0,7:0.000}°        {1,5} Steps", feedbackTilt * 180 / PI, stepsTilt) + Environment.NewLine);
                // we take phantom configuration
                var stepsTranslation = -(int)(Tan(feedbackTilt) * cyConfigList[0].Focus * laserHead.TranslationScale);
                if (laserHead.InvertedX) stepsTranslation = -stepsTranslation;
                scanProgress.OnProgressEX(string.Format("          Trans                {0,5} Steps", stepsTranslation) + Environment.NewLine);
                // The first config's TiltAddr drives rotation and the second config's drives tilt.
                // The rail move is limited by RailMaxPasBruts.
                aldetia.TurnDevice(cyConfigList[0].TiltAddr, stepsRot, 0, 0);
                aldetia.TurnDevice(cyConfigList[1].TiltAddr, stepsTilt, 0, 0);
                aldetia.TurnDevice((byte)laserHead.RailAdr, stepsTranslation, 0, laserHead.RailMaxPasBruts);
            }
            else
            {
                scanProgress.OnProgressEX("          Calibration OK" + Environment.NewLine);
            }
            return needsMoving;
        }

        /// <summary>
        /// Acts only when the first config's rail is the head's rail; otherwise p0, p1 and p2 keep
        /// the caller's values. Each cell is centered with CenterCell and then measured with
        /// CellScan, in the order first, second, then the cell from the second config.
        /// </summary>
        private void ScanCellulesFantomeInternal(ILaserHead laserHead, IList<PhantomConfig> cyConfigList, CalibrationProgressDelegate progress, ref double p0, ref double p1, ref double p2, bool pCoarse)
        {
            if (cyConfigList[0].RailAddr == laserHead.RailAdr)
            {
                var railMotorCenter = 0;
                var maxSteps = laserHead.RailMaxPasBruts;
                var isXM = laserHead is HeadXM;
                var aldetia = MidatraModules.AldetiaRewrite;

                // The rail motor device is created for the Aldetia module, given the first
                // config's rail address, and used as an ISDRVTrajectory for the moves.
                var rail = MidatraModules.Instance.CreateDeviceForAldetia("SmartDRIVE", string.Empty, 0x00);

                rail.SetAddress(cyConfigList[0].RailAddr);
                var firstCell = cyConfigList[0].Channel1;
                var secondCell = cyConfigList[0].Channel2;
                // premiere cellule
                var cyAlignConfig0 = cyConfigList[0].GenerateCyAlignConfig();
                var scanProgress0 = new ScanProgress(aldetia, laserHead, progress, cyAlignConfig0.Channel1);
                scanProgress0.OnProgressEX(string.Format("Cell {0} ", cyAlignConfig0.Channel1));
                // The CenterCell result is only reported as progress text; the position used later
                // comes from CellScan.
                var ret = aldetia.CenterCell(0, 0, 
                    laserHead.RailMaxPasBruts, 
                     rail as ISDRVTrajectory, 
                    isXM,
                    railMotorCenter,
                    maxSteps,
                    cyAlignConfig0,
                    laserHead.InvertedX,
                    scanProgress0);
                scanProgress0.OnProgressEX(string.Format("{0}", ret));
                p0 = CellScan(laserHead, 0, aldetia, rail, cyAlignConfig0, scanProgress0, pCoarse);

                // deuxieme cellule : continuer le scan dans le même sens
                var scanProgress1 = new ScanProgress(aldetia, laserHead, progress, cyAlignConfig0.Channel2);
                scanProgress0.OnProgressEX(string.Format("Cell {0} ", cyAlignConfig0.Channel2));
                ret = aldetia.CenterCell(1, 0,
                    laserHead.RailMaxPasBruts,
                    rail as ISDRVTrajectory,
                    isXM,
                    railMotorCenter,
                    maxSteps,
                    cyAlignConfig0,
                    laserHead.InvertedX,
                    scanProgress1);
                scanProgress1.OnProgressEX(string.Format("{0}", ret));
                p1 = CellScan(laserHead, 1, aldetia, rail, cyAlignConfig0, scanProgress1, pCoarse);

                var cyAlignConfig2 = cyConfigList[1].GenerateCyAlignConfig();
                //find the diode from the beam which is found by head direction 
                bool split = cyAlignConfig2.Channel2 == firstCell || cyAlignConfig2.Channel2 == secondCell;
                var scanProgress2 = new ScanProgress(aldetia, laserHead, progress,
                    split ? cyConfigList[1].Channel1 : cyConfigList[1].Channel2);
                scanProgress0.OnProgressEX(string.Format("Cell {0} ", split ? cyConfigList[1].Channel1 : cyConfigList[1].Channel2));
                // The sensor index is 0 on a split rail and 1 otherwise, consistent with the
                // channel chosen for scanProgress2.
                ret = aldetia.CenterCell(split ? 0 : 1, 0,
                    laserHead.RailMaxPasBruts,
                    rail as ISDRVTrajectory,
                    isXM,
                    railMotorCenter,
                    maxSteps,
                    cyAlignConfig2,
                    laserHead.InvertedX,
                    scanProgress2);
                scanProgress2.OnProgressEX(string.Format("{0}", ret));
                p2 = CellScan(laserHead, split ? 0 : 1, aldetia, rail, cyAlignConfig2, scanProgress2, pCoarse);
                scanProgress0.OnProgressEX(Environment.NewLine); 
            }
        }

        /// <summary>
        /// Relative move: it pings the device, reads its current position from Status, sends Goto
        /// to that position plus nbsteps, and waits with a limit of 30000.
        /// </summary>
        private static void XSteps(ISDRVTrajectory trj, int nbsteps)
        {
            trj.Device().PingEx(0);
            var status = trj.Device().Status(); 
            trj.Goto(nbsteps + status.Position, 0, 0, 0);
            trj.Wait(30000);
        }

        /// <summary>
        /// Returns a cell position in encoder units. In coarse mode that is the current encoder
        /// reading after centering. Otherwise it sweeps across the cell and fits a line to find
        /// where the sensor value crosses zero.
        /// </summary>
        private static double CellScan(
            ILaserHead laserHead,
            int cell,
            ManagedAldetia aldetia,
            IATBDevice rail,
            CYAlignConfig cyAlignConfig,
            ScanProgress scanProgress,
            bool pCoarse)
        {
            scanProgress.OnProgressEX("/");
            double cellPos;
            if (pCoarse)
            {
                cellPos = laserHead.XFromEncoderRounded;
            }
            else
            {
                // With TranslationScale 1000 and NbScanPoints 40, halfScan is 800 and pas is
                // 1600/40 = 40 steps; integer division drops any remainder.
                var halfScan = (int)(laserHead.TranslationScale * HALF_SCAN_LNG);
                // aller chercher la cellule
                var pas = 2 * halfScan / cyAlignConfig.NbScanPoints;
                // XM heads go straight to −halfScan. Others overshoot by BLASH_LNG × scale and
                // come back, ending at the same net −halfScan.
                if (laserHead is HeadXM)
                {
                    XSteps(rail as ISDRVTrajectory, -halfScan);
                }
                else
                {
                    XSteps(rail as ISDRVTrajectory, -halfScan - (int)(laserHead.TranslationScale * BLASH_LNG));
                    Thread.Sleep(BLASH_PAUSE);
                    XSteps(rail as ISDRVTrajectory, (int)(laserHead.TranslationScale * BLASH_LNG));
                }
                var Position = new int[cyAlignConfig.NbScanPoints];
                var Value = new int[cyAlignConfig.NbScanPoints];
                int maxrange;
                int failedReads = 0;
                int firstValue = 0;
                // The index advances only on good reads, and every good read is followed by one
                // step. The loop stops early when a reading has the opposite sign to the first one
                // and a magnitude above 1000. For example, a first value of −800 followed by +1200
                // ends the sweep, while +900 does not.
                for (maxrange = 0;
                    maxrange < cyAlignConfig.NbScanPoints;
                     )
                {
                    aldetia.ReadOneSensorFiltered(cell, scanProgress,  cyAlignConfig);
                    if (!aldetia.IsCellOK())
                    {
                        if (++failedReads > MAX_CALIB_ITERATION)
                        {
                            throw new HardwareException(Messages.Exception_CelFanNonDet);
                        }
                    }
                    else
                    {
                        if (maxrange == 0)
                        {
                            firstValue = aldetia.GetCellFiltered();
                        }
                        else
                        {
                            if (Sign(firstValue) != Sign(aldetia.GetCellFiltered()) && Abs(aldetia.GetCellFiltered()) > 1000)
                            {
                                break;
                            }
                        }
                        // Reached only after the sign check, so the reading that ends the sweep is
                        // never stored.
                        failedReads = 0;
                        Value[maxrange] = aldetia.GetCellFiltered();
                        Position[maxrange] = laserHead.XFromEncoderRounded;
                        maxrange++;
                        XSteps(rail as ISDRVTrajectory, pas);
                    }
                }
                // rangeLimit may be smaller than NbScanPoints after an early stop. The rail is
                // later moved by halfScan − rangeLimit × pas, which undoes the −halfScan start and
                // the forward steps. For example, 800 − 40 × 40 = −800 returns it to the starting
                // position.
                var rangeLimit = maxrange;



                // aldetia a remis ŕ plat la config, on exploite pour la calibration laser
                // regression linéaire pour determiner le centre de la cellule
                var sumPosRegression = 0.0;
                // Sums for an ordinary least-squares line Value = A0 + A1 × Position, taken over
                // the points near zero.
                var sumPosSquareRegression = 0.0;
                var sumPosPositionRegression = 0.0;
                var sumPositionRegression = 0.0;
                var numPointsRegression = 0;
                //calculer la regression proche du point de passage de la cellule
                for (int range = 0;
                    range < rangeLimit;
                    range++)
                {
                    // proche de la cellule
                    if (Abs(Value[range]) < MAX_VALUE_FOR_REGRESSION)
                    {
                        numPointsRegression++;
                        sumPosRegression = sumPosRegression + Position[range];
                        sumPosSquareRegression = sumPosSquareRegression + (double)Position[range] * Position[range];
                        sumPosPositionRegression = sumPosPositionRegression + (double)Position[range] * Value[range];
                        sumPositionRegression = sumPositionRegression + Value[range];
                    }
                }
                // Fallback when fewer than two near-zero points exist. It starts at the first
                // index whose next value differs from Value[0], then adds points until one equals
                // the last stored value.
                if (numPointsRegression < 2)
                {
                    sumPosRegression = 0.0;
                    sumPosSquareRegression = 0.0;
                    sumPosPositionRegression = 0.0;
                    sumPositionRegression = 0.0;
                    numPointsRegression = 0;
                    // valeur non valide
                    int range = 0;
                    for (; range < rangeLimit - 1; range++)
                    {
                        // calculer la regression ŕ partir du premier achangement de valeur
                        if (Value[range + 1] != Value[0])
                        {
                            numPointsRegression++;
                            sumPosRegression = sumPosRegression + Position[range];
                            sumPosSquareRegression = sumPosSquareRegression + (double)Position[range] * Position[range];
                            sumPosPositionRegression = sumPosPositionRegression + (double)Position[range] * Value[range];
                            sumPositionRegression = sumPositionRegression + Value[range];
                            break;
                        }
                    }
                    // arreter la regression au premier 
                    for (range = range + 1; range < rangeLimit; range++)
                    {
                        numPointsRegression++;
                        sumPosRegression = sumPosRegression + Position[range];
                        sumPosSquareRegression = sumPosSquareRegression + (double)Position[range] * Position[range];
                        sumPosPositionRegression = sumPosPositionRegression + (double)Position[range] * Value[range];
                        sumPositionRegression = sumPositionRegression + Value[range];
                        if (Value[range] == Value[rangeLimit - 1])
                        {
                            break;
                        }
                    }
                }

                // retourner ŕ la position rail d'avant
                XSteps(rail as ISDRVTrajectory, halfScan - rangeLimit * pas);

                // calculer la corrélation linéaire 
                double regressionDenom =
                    (numPointsRegression * sumPosSquareRegression - sumPosRegression * sumPosRegression);
                // The denominator is zero when the points have fewer than two distinct positions,
                // including when none were taken; then no line can be fitted.
                if (regressionDenom == 0)
                {
                    log.ErrorFormat("CellScan : regression lineaire impossible : denominateur nul");
                    throw new HardwareException(Messages.Exception_CalibRegressionPb);
                }
                //ordonnée  à l'origine
                double regressionA0 = (
                    (sumPositionRegression * sumPosSquareRegression - sumPosPositionRegression * sumPosRegression) /
                    regressionDenom);
                // coefficient directeur
                double regressionA1 = (
                    (numPointsRegression * sumPosPositionRegression - sumPositionRegression * sumPosRegression) /
                    regressionDenom);
                if (regressionA1 == 0)
                {
                    log.ErrorFormat("CellScan : regression lineaire impossible : pente nulle");
                    throw new HardwareException(Messages.Exception_CalibRegressionPb);
                }

                // Solves A0 + A1 × x = 0. For example, −200 at 1000 and +200 at 1040 give a slope
                // of 10 and an intercept of −10200, so the cell is at 1020.
                cellPos = (-regressionA0 / regressionA1);
            }
            scanProgress.OnProgressEX("OK ");
            return cellPos;
        }

        /// <summary>
        /// RŔZ du syztčme pour le re-calibration
        /// </summary>
        public void SetupSysteme()
        {

            // **************  RŔZ des variables ************** //
            // Rz de l'etat actif des lasers
            foreach (var h in HitSystem.Instance.TetesMap.Values)
            {
                // Only present heads have their active laser reset to 0; absent heads are left as
                // they are.
                if (h.PresenceTete)
                {
                    h.LaserActif = 0;
                }
            }
        }

        /// <summary>
        /// Builds a new map with two entries per head, red first and then green, read through
        /// GetCalibration.
        /// </summary>
        public IDictionary<ILaserHead, IList<Calibration>> GetCurrentCalibrationsMap()
        {
            IDictionary<ILaserHead,IList<Calibration>> res = new Dictionary<ILaserHead,IList<Calibration>>();
            foreach (var h in HitSystem.Instance.TetesMap.Values)
            {
                var list = new List<Calibration>();
                list.Add(h.GetCalibration(CouleurLaser.ROUGE));
                list.Add(h.GetCalibration(CouleurLaser.VERT));
                res.Add(h, list);
            }
            return res;
        }

        /// <summary>
        /// Pings the generic device at address 0x10. Only DeviceOfflineException maps to false; any
        /// other exception reaches the caller.
        /// </summary>
        public bool PingFantome()
        {
            var phantomDevice = MidatraModules.Instance.CreateDevice("Generic", string.Empty, 0x10);
            var ret = true;
            try
            {
                phantomDevice.PingEx(0);
            }
            catch (DeviceOfflineException e)
            {
                log.ErrorFormat("PingFantome: {0}", e.Message);
                ret = false;
            }
            return ret;
        }
        


        /// <summary>
        /// Put the laser in plane generating mode
        /// </summary>
        private static void SetupLaser(ILaserHead laserHead, byte couleur)
        {
            // The colour is set as the active laser before modulation is switched on.
            laserHead.LaserActif = couleur;
            laserHead.ModulationOn();
        }

        /// <summary>
        /// Put the laser back into OFF state
        /// </summary>
        private static void TeardownLaser(ILaserHead laserHead)
        {
            // Does nothing for an offline head; otherwise it stops translation and switches the
            // laser off.
            if (laserHead.OnLine)
            {
                laserHead.Translation.Stop();
                laserHead.LaserActif = 0;
            }
        }

        public Calibration PsdCalibrateLaserPlane(
            ILaserHead laserHead, 
            byte couleur, 
            CalibrationProgressDelegate progress)
        {
            var attenteDisponibiliteProgress = new AttenteDisponibiliteProgress(laserHead, progress);
            // The online check runs before the laser is set up, so this exception skips the
            // finally teardown.
            if (laserHead.StatutTete!=StatutTeteEnum.Online)
                throw new ApplicationException("Head not online, impossible to calibrate");

            try
            {
                SetupLaser(laserHead, couleur);

                // The head moves to its stored calibration only after a calibration file was
                // loaded or written in this service; the callback reports motor positions while it
                // waits.
                if (CalibrationFileFound)
                    laserHead.GoToCalibration(attenteDisponibiliteProgress.AttenteDisponibiliteCallback);

                IPlaneCalibrator planeCalibrator = new PlaneCalibrator(laserHead, couleur, progress);
                planeCalibrator.disableUserInteraction = disableUserInteraction;
                return planeCalibrator.Run();
            }
            finally
            {
                TeardownLaser(laserHead);
            }
        }

        public IDictionary<int, double> PsdCheckLaserPlane(
            ILaserHead laserHead,
            byte couleur,
            bool useTranslation,
            CalibrationProgressDelegate progress)
        {
            var attenteDisponibiliteProgress = new AttenteDisponibiliteProgress(laserHead, progress);
            try
            {
                SetupLaser(laserHead, couleur);
                IPlaneCalibrator planeCalibrator = new PlaneCalibrator(laserHead, couleur, progress);
                // Unlike calibration, this has no online check and no move to the stored
                // calibration; the laser is still turned off in finally.
                return planeCalibrator.Check(useTranslation);
            }
            finally
            {
                TeardownLaser(laserHead);
            }
        }

       
        /// <summary>
        /// Adapter that turns the progress delegate into a WaitingCallbackDelegate for head
        /// movements; each call refreshes the motor positions with no throttling.
        /// </summary>
        private  class AttenteDisponibiliteProgress
        {
            private ILaserHead _laserHead;
            private CalibrationProgressDelegate progress;
            private CalibrationProgressContext cpContext = new CalibrationProgressContext();

            public WaitingCallbackDelegate AttenteDisponibiliteCallback
            {
                get { return OnProgress; }
            }

            public AttenteDisponibiliteProgress(ILaserHead laserHead, CalibrationProgressDelegate progress)
            {
                this.progress = progress;
                this._laserHead = laserHead;
                // The status starts with cell 1 marked not OK and a value of 0, because no sensor
                // is read while waiting.
                cpContext.CyAlignStatus.Set(0, 1, false, 0.0);
            }

            /// <summary>
            /// Returns the delegate's answer directly, so true asks the waiting head movement to
            /// stop.
            /// </summary>
            public bool OnProgress()
            {
                FillCpContext(_laserHead, ref cpContext);
                return progress(ref cpContext);
            }
        }
    }
}
