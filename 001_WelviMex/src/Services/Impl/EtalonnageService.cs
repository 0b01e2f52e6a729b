/*
 * Calibrates a laser head's translation axis against a linearizer device and exposes the resulting
 * error curves. GotoAxisCalStartPos must be called before an automatic run, because that is where
 * the linearizer is obtained. An automatic run, either calibration or validation, lights only the
 * head under test and steps it across a range bounded by both devices. It records set points and
 * device readings in the shared resultats table, refits the linearization on calibration, and then
 * returns the head to its start position and restores laser colours. A manual session runs
 * Prepare, then Start, then Next or Previous as the operator enters each PositionMesure, and
 * finally End to fit and log. BuildOutputCurves turns resultats into three-column curves for both
 * paths.
 */
using WelviMex.Hardware;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using log4net;
using System;
using System.Windows.Forms;
using MidaTra.Exceptions;

namespace WelviMex.Services.Impl
{
    class EtalonnageService : IEtalonnageService
    {
        static readonly ILog log = LogManager.GetLogger(typeof(EtalonnageService));
        private const int SENSOR_CELL_ID = 3;
        /// <summary>
        /// Obtained from LinearizerFactory only in GotoAxisCalStartPos, so Etalonnage and
        /// ValidationEtalonnage depend on that call having run first.
        /// </summary>
        private Linearizer linearizationDevice;
        /// <summary>
        /// Number of sample points returned by GetInterpolationCurve.
        /// </summary>
        private const int INTERPOLATION_CURVE_POINTS = 200;
        /// <summary>
        /// Margin kept inside the linearizer's travel at both ends of an automatic run.
        /// </summary>
        private const int ETALON_ALIGN_MARGING = 5;
        /// <summary>
        /// Margin kept inside the head's travel in an automatic run. Multiplied by MANUAL_MARGIN,
        /// it is also the inward shift for an end-point realignment retry.
        /// </summary>
        private const int TETE_MARGIN = 3;
        /// <summary>
        /// Margin kept inside the head's travel for manual set points. It is also the minimum
        /// number of points in a validation run.
        /// </summary>
        private const int MANUAL_MARGIN = 2;
        /// <summary>
        /// Progress callback of the current run, read by AvancementCallback. It is replaced on each
        /// run and by GotoAxisCalStartPos.
        /// </summary>
        private ProcessProgressDelegate avancement;
        /// <summary>
        /// Bound to AvancementCallback once, and handed to hardware moves and waits as their
        /// waiting callback.
        /// </summary>
        private WaitingCallbackDelegate attenteDisponibiliteCallback;
        /// <summary>
        /// Per-point table with six columns: 0 and 5 hold the measured device position, 1 is always
        /// 0, 2 is the head readback, 3 is the set point (the head readback on calibration), and 4
        /// is the head target. A manual session fills only column 3, plus column 5 from the
        /// operator.
        /// </summary>
        private Double[,] resultats;
        /// <summary>
        /// Number of rows in the manual session and the index of the current row.
        /// </summary>
        private Int32 positionCount;
        private Int32 positionIndex;

        /// <summary>
        /// Progress range and value reported through avancement. ProcessMax is the number of points
        /// in the run.
        /// </summary>
        public Double ProcessMin { get; set; }
        public Double ProcessMax { get; set; }
        public Double ProcessValue { get; set; }

        public EtalonnageService()
        {
            attenteDisponibiliteCallback = new WaitingCallbackDelegate(AvancementCallback);
        }

        /// <summary>
        /// Does nothing when no linearizer has been obtained yet.
        /// </summary>
        public void ParkCalibrationDevice()
        {
            linearizationDevice?.Park();
        }

        /// <summary>
        /// When the linearizer is online, the head is coloured and calibrated, and a finally block
        /// sends it back to its start position and restores colours, so an abort or error still
        /// leaves the head parked. When offline, the user is told and a curve array with zero rows
        /// is returned.
        /// </summary>
        public Double[,] Etalonnage(ILaserHead laserHead, Int32 nbPas, ProcessProgressDelegate avancement)
        {
            Double[,] result;

            if (linearizationDevice.isOnline)
            {
                try
                {
                    SetupColors(laserHead);
                    result = EtalonnageInternal(laserHead, nbPas, false, avancement);
                }
                finally
                {
                    GotoAxisCalStartPos(laserHead, avancement);
                    RestoreColors();
                }
            }
            else
            {
                MessageBox.Show(Messages.Err_notinit, Messages.TagSys_Etalonneur, MessageBoxButtons.OK);
                return BuildOutputCurves(laserHead, 0, false);
            }

            return result;
        }

        /// <summary>
        /// Same flow as Etalonnage with isValidation set, so the head is driven through its
        /// existing linearization and no coefficients are refitted.
        /// </summary>
        public Double[,] ValidationEtalonnage(ILaserHead laserHead, Int32 nbPas, ProcessProgressDelegate avancement)
        {
            Double[,] result;
            if (linearizationDevice.isOnline)
            {
                try
                {
                    SetupColors(laserHead);
                    result = EtalonnageInternal(laserHead, nbPas, true, avancement);
                }
                finally
                {
                    GotoAxisCalStartPos(laserHead, avancement);
                    RestoreColors();
                }
            }
            else
            {
                MessageBox.Show(Messages.Err_notinit, Messages.TagSys_Etalonneur, MessageBoxButtons.OK);
                return BuildOutputCurves(laserHead, 0, true);
            }

            return result;
        }

        /// <summary>
        /// Samples the head's full step range at 200 points, converting steps to position with
        /// XScale, and gives the linearization correction at each point. The step uses integer
        /// division: for 0 to 2000 steps it is 2000/199 = 10, so the last sample is at 1990 steps.
        /// </summary>
        public Double[,] GetInterpolationCurve(ILaserHead laserHead)
        {
            Int32 minX = laserHead.XStepsMin;
            Int32 step = (laserHead.XStepsMax - minX) / (INTERPOLATION_CURVE_POINTS - 1);
            Double[,] points = new Double[INTERPOLATION_CURVE_POINTS, 2];
            for (Int32 i = 0; i < INTERPOLATION_CURVE_POINTS; i++)
            {
                Double x = (minX + i * step) / laserHead.XScale;
                points[i, 0] = x;
                // Column 1 holds the correction, which is the linearized position minus the raw
                // position, not the linearized value itself.
                points[i, 1] = laserHead.AxisLinearization.DirectLinearization(x) - x;
            }

            return points;
        }

        /// <summary>
        /// Also replaces the linearizer with a new one from the factory and the progress callback
        /// with the given one, which is null by default. Tilt, rotation and translation are sent to
        /// their calibration or zero positions, and then both devices are waited on without a
        /// callback. The result is always true.
        /// </summary>
        public Boolean GotoAxisCalStartPos(ILaserHead laserHead, ProcessProgressDelegate avancement = null)
        {
            this.avancement = avancement;
            linearizationDevice = LinearizerFactory.getLinearizer();

            // Deplacemement en 0 avant le début de l'étalonnage
            laserHead.TiltToCalibration();
            laserHead.RotToCalibration();
            laserHead.moveToMechanicalZero(false);

            linearizationDevice.WaitDone(null);
            laserHead.Translation.WaitDone();
            return true;
        }

        /// <summary>
        /// Returns true to request an abort, which happens when avancement returns false. Progress
        /// is then reported once more as 0. avancement must already be set when this runs.
        /// </summary>
        private Boolean AvancementCallback()
        {
            Boolean abort = !avancement(ProcessMin, ProcessMax, ProcessValue, 0);
            if (abort)
            {
                ProcessValue = 0;
                avancement(ProcessMin, ProcessMax, ProcessValue, 0);
            }

            return abort;
        }

        /// <summary>
        ///  Etalonnage par paliers de la tête de laser
        /// </summary>
        /// <param name="laserHead"> 
        ///     Tête devant être étalonnée.
        /// </param>
        /// <param name="nbPointsSouhaites">
        ///     Nombre de pas souhaité de paliers 
        /// </param>
        private Double[,] EtalonnageInternal(ILaserHead laserHead, Int32 nbPointsSouhaites, Boolean isValidation, ProcessProgressDelegate avancement)
        {
            this.avancement = avancement;
            Double origineCapteur = 0;
            // Calibration needs at least as many points as the linearization has nodes, and
            // validation needs at least 2. For example, with 10 nodes a request for 5 points runs
            // 10.
            Int32 nbPointsUtilisesTrace = isValidation ? MANUAL_MARGIN : laserHead.AxisLinearization.NodeNumbers;
            if (nbPointsSouhaites < nbPointsUtilisesTrace)
            {
                nbPointsSouhaites = nbPointsUtilisesTrace;
            }
            ProcessMin = 0;
            ProcessMax = nbPointsSouhaites;
            ProcessValue = 0;
            // Reports progress 0 of ProcessMax before any move.
            AvancementCallback();

            if (linearizationDevice.isOnline == false)
            {
                throw new Exception(Messages.Exception_AxeEtaNonDet);
            }
            laserHead.Translation.WaitDone(attenteDisponibiliteCallback);

            // 1) recherche de la cellule Capteur avec gestion correspondance LC et état IntraCell.
            if (linearizationDevice.CheckIfScanNeeded())
            {
                if (linearizationDevice.Trouve(true) == false)
                {
                    throw new Exception(Messages.Exception_NapPasTro);
                }
            }

            // 2) Calage du capteur sur la cellule.
            if (linearizationDevice.alignOnCell() == false)
            {
                throw new Exception(Messages.Exception_NapPasTro);
            }

            // origine etalonageDevice = Position courante qui doit donner zero.
            origineCapteur = linearizationDevice.readXMetric();

            // déplacement du nappe en dehors de la cellule pour relecture des capteurs
            laserHead.XMoveMetricOpenLoopNoWait(linearizationDevice.HalfCellLength / 2, attenteDisponibiliteCallback);
            // The head is shifted by a quarter of the cell length so that the sensor reading below
            // is taken off the cell.
            laserHead.Translation.WaitDone(attenteDisponibiliteCallback);

            // direction du sens de deplacement
            linearizationDevice.readSensor();
            // The sign of the sensor after the shift gives the direction used to mirror the
            // device's limits and to sign every device measurement.
            Int32 direction = Math.Sign(linearizationDevice.value);

            Double etalonLimiteMaxPos, etalonLimiteMinPos;
            // The range is bounded by both the device's travel around its origin and the head's
            // travel. For example, a device travel of 0..300 with origin 150 and a head travel of
            // -140..140 give a maximum of min(145, 137) = 137 and a minimum of max(-145, -137) =
            // -137.
            if (direction > 0)
            {
                etalonLimiteMaxPos = Math.Min(linearizationDevice.XMaxMetric - origineCapteur - ETALON_ALIGN_MARGING, laserHead.XMaxMetric - TETE_MARGIN);
                etalonLimiteMinPos = Math.Max(linearizationDevice.XMinMetric - origineCapteur + ETALON_ALIGN_MARGING, laserHead.XMinMetric + TETE_MARGIN);
            }
            else
            {
                // With a negative direction, the device travel is mirrored about the origin before
                // bounding.
                etalonLimiteMaxPos = Math.Min(-linearizationDevice.XMinMetric + origineCapteur - ETALON_ALIGN_MARGING, laserHead.XMaxMetric - TETE_MARGIN);
                etalonLimiteMinPos = Math.Max(-linearizationDevice.XMaxMetric + origineCapteur + ETALON_ALIGN_MARGING, laserHead.XMinMetric + TETE_MARGIN);
            }

            // Spacing of the head targets. With the example range of 274 and 11 points, it is
            // 27.4.
            Double pas = (etalonLimiteMaxPos - etalonLimiteMinPos) / (nbPointsSouhaites - 1);
            Double positionTete = etalonLimiteMinPos;
            // First device target, in the device's own coordinates: -137 * 1 + 150 = 13 in the
            // example.
            Double v = etalonLimiteMinPos * direction + origineCapteur;

            Int32 nbPointsUtilises = 0;
            resultats = new Double[nbPointsSouhaites, 6];
            for (Int32 i = 0; i < nbPointsSouhaites; i++)
            {
                try
                {
                    // The device move is started before the head move so both run together. A false
                    // return (target out of range) is treated as unstable, but the exception is
                    // raised only after both moves finish.
                    Boolean stable = linearizationDevice.XMoveMetricOpenLoopNoWait(v, attenteDisponibiliteCallback);

                    if (isValidation)
                    {
                        // In validation, the head is commanded through the inverse linearization,
                        // so that a correct linearization brings it to positionTete.
                        Double tetePos = laserHead.AxisLinearization.InverseLinearization(positionTete);
                        laserHead.XMoveToSafe(tetePos, attenteDisponibiliteCallback);
                    }
                    else
                    {
                        laserHead.XMoveToSafe(positionTete, attenteDisponibiliteCallback);
                    }
                    // Both moves must finish before the alignment and the readings below.
                    laserHead.Translation.WaitDone(attenteDisponibiliteCallback);
                    linearizationDevice.WaitDone(attenteDisponibiliteCallback);

                    if (stable == false)
                    {
                        throw new Exception(Messages.Exception_ProAxeEta);
                    }

                    // Only the first and last points get a second alignment attempt, shifted
                    // inward by TETE_MARGIN*MANUAL_MARGIN, which is 6. On the middle points an
                    // alignment failure is ignored. The shifted point is then the set point.
                    Double consigne = positionTete;
                    if (!linearizationDevice.alignOnCell() && (i == 0 || i == nbPointsSouhaites - 1))
                    {
                        // Retente avec une décalage - margin * 2
                        consigne = positionTete + (i == 0 ? TETE_MARGIN : -TETE_MARGIN) * MANUAL_MARGIN;
                        // When validating, the retry target also goes through the inverse
                        // linearization.
                        laserHead.XMoveMetricOpenLoopNoWait(isValidation ? laserHead.AxisLinearization.InverseLinearization(consigne) : consigne, attenteDisponibiliteCallback);
                        laserHead.Translation.WaitDone(attenteDisponibiliteCallback);

                        if (!linearizationDevice.alignOnCell())
                        {
                            throw new Exception(Messages.Exception_ProAxeEta);
                        }
                    }

                    // Column 3 is the set point for validation but the head's readback for
                    // calibration.
                    if (isValidation)
                    {
                        resultats[nbPointsUtilises, 3] = consigne;
                    }
                    else
                    {
                        resultats[nbPointsUtilises, 3] = laserHead.readXMetric();
                    }
                    // Columns 5 and 0 both hold the device's displacement from its origin, signed
                    // by direction. BuildOutputCurves uses column 5.
                    resultats[nbPointsUtilises, 5] = (linearizationDevice.readXMetric() - origineCapteur) * direction;
                    resultats[nbPointsUtilises, 0] = (linearizationDevice.readXMetric() - origineCapteur) * direction;

                    resultats[nbPointsUtilises, 1] = 0;

                    // La position tête moyenne = position tête     (avec le système hors asservissement il est utile de garder les deux)
                    resultats[nbPointsUtilises, 2] = laserHead.readXMetric();

                    // La cible en des capteurs.
                    resultats[nbPointsUtilises, 4] = positionTete;

                    ++nbPointsUtilises;

                    ProcessValue++;

                    // The next device target is taken from where the device actually is plus one
                    // step, rather than from the previous target.
                    v = linearizationDevice.readXMetric() + pas * direction;

                    // An abort requested through the progress callback ends the run with
                    // InterruptedException after the current point.
                    if (AvancementCallback())
                    {
                        throw new InterruptedException();
                    }
                }
                catch (HardwareException e)
                {
                    log.ErrorFormat("Etalonnage: {0}", e.Message);
                    throw new Exception(e.Message);
                }

                // The head target advances by a fixed step from the start, independent of the
                // readings.
                positionTete = positionTete + pas;
            }

            // Only calibration refits the polynomial; validation just records its results.
            if (!isValidation)
            {
                // Calcul des coef interpolation
                laserHead.AxisLinearization.CalculCoefficientsPoly(resultats);
            }

            // Enregistrement dans le hardware
            laserHead.AxisLinearization.RecordLog(isValidation, resultats, nbPointsUtilises, 0, origineCapteur, false);

            // The curves cover only the points actually recorded.
            return BuildOutputCurves(laserHead, nbPointsUtilises, isValidation);
        }

        /// <summary>
        /// Puts every online head back to its initial laser setting.
        /// </summary>
        private void RestoreColors()
        {
            // Restauration des couleurs
            foreach (ILaserHead tete in HitSystem.Instance.TetesOnline)
            {
                tete.LaserActif = tete.LaserActifInitial;
            }
        }

        /// <summary>
        /// Every other online head is switched off. If the head under test was off, it gets green
        /// when OnlyOneDiode is 2 and red otherwise; if it was already lit, it keeps its laser.
        /// Modulation is then turned on for the head under test.
        /// </summary>
        private void SetupColors(ILaserHead laserHead)
        {
            // Mets en place des couleurs
            foreach (ILaserHead tete in HitSystem.Instance.TetesOnline)
            {
                if (laserHead != tete)
                {
                    tete.LaserActif = 0;
                    continue;
                }

                if (laserHead.LaserActif == 0)
                {
                    laserHead.LaserActif = laserHead.OnlyOneDiode == 2 ? CouleurLaser.VERT : CouleurLaser.ROUGE;
                }
            }

            laserHead.ModulationOn();
        }

        public Int32 PositionCount
        {
            get
            {
                return positionCount;
            }
        }

        public Int32 PositionIndex
        {
            get
            {
                return positionIndex;
            }
        }

        /// <summary>
        /// Set point of the current manual row. It reads resultats, so it needs a run or
        /// StartEtalonnageManuel first.
        /// </summary>
        public Double PositionConsigne
        {
            get
            {
                return resultats[positionIndex, 3];
            }
        }

        /// <summary>
        /// Value the operator enters for the current manual row. It is stored into column 5 by
        /// Next, Previous and End.
        /// </summary>
        public Double PositionMesure { get; set; }

        /// <summary>
        /// Lights only the head under test and moves it to 0.
        /// </summary>
        public void PrepareEtalonnageManuel(ILaserHead laserHead)
        {
            SetupColors(laserHead);
            laserHead.XMoveToSafe(0, null);
        }

        /// <summary>
        /// Resets the head's linearization, then lays out set points evenly inside the head's
        /// travel less MANUAL_MARGIN, rounded with Math.Round. For example, a travel of -100..100
        /// with 5 points gives -98, -49, 0, 49 and 98.
        /// </summary>
        public void StartEtalonnageManuel(ILaserHead laserHead, Int32 nbPointsSouhaites)
        {

            laserHead.AxisLinearization.Reset();

            // Calcul des positions à atteindre
            Double etalonLimiteMaxPos = laserHead.XMaxMetric - MANUAL_MARGIN;
            Double etalonLimiteMinPos = laserHead.XMinMetric + MANUAL_MARGIN;

            Double pas = (etalonLimiteMaxPos - etalonLimiteMinPos) / (nbPointsSouhaites - 1);
            resultats = new Double[nbPointsSouhaites, 6];
            Double positionTete = etalonLimiteMinPos;

            for (Int32 i = 0; i < nbPointsSouhaites; i++)
            {
                resultats[i, 3] = Math.Round(positionTete);
                positionTete = positionTete + pas;
            }

            positionIndex = 0;
            positionCount = nbPointsSouhaites;
            GotoCurrentConsigneManu(laserHead);
            // Column 5 of a new table is 0, so the first measurement starts at 0.
            PositionMesure = resultats[0, 5];
        }

        /// <summary>
        /// Saves the measurement still being edited, fits the polynomial from all rows, and logs
        /// them with zero origins and the manual flag set.
        /// </summary>
        public Double[,] EndEtalonnageManuel(ILaserHead laserHead)
        {
            resultats[positionIndex, 5] = PositionMesure;

            // Calcul des coef interpolation
            laserHead.AxisLinearization.CalculCoefficientsPoly(resultats);

            // Enregistrement dans le hardware et des débugs
            laserHead.AxisLinearization.RecordLog(false, resultats, resultats.GetLength(0), 0, 0, true);
            return BuildOutputCurves(laserHead, resultats.GetLength(0), false);
        }

        /// <summary>
        /// The current measurement is saved before moving. At the last row the index stays put and
        /// the head is sent to the same set point again. Otherwise the new row's earlier
        /// measurement is loaded back into PositionMesure.
        /// </summary>
        public void NextEtalonnageManuel(ILaserHead laserHead)
        {
            resultats[positionIndex, 5] = PositionMesure;
            if (positionIndex + 1 < positionCount)
            {
                positionIndex++;
                PositionMesure = resultats[positionIndex, 5];
            }
            GotoCurrentConsigneManu(laserHead);
        }

        /// <summary>
        /// Same as NextEtalonnageManuel in the other direction, stopping at row 0.
        /// </summary>
        public void PreviousEtalonnageManuel(ILaserHead laserHead)
        {
            resultats[positionIndex, 5] = PositionMesure;
            if (positionIndex > 0)
            {
                positionIndex--;
                PositionMesure = resultats[positionIndex, 5];
            }
            GotoCurrentConsigneManu(laserHead);
        }

        /// <summary>
        /// Moves without a callback and blocks until the translation is done.
        /// </summary>
        private void GotoCurrentConsigneManu(ILaserHead laserHead)
        {
            Double positionTete = resultats[positionIndex, 3];
            laserHead.XMoveToSafe(positionTete, null);
            laserHead.Translation.WaitDone(null);
        }

        /// <summary>
        /// Column 0 is the set point. For calibration, column 1 is the measurement minus the set
        /// point, and column 2 is the measurement minus the linearized set point. For validation,
        /// column 1 is 0 and column 2 is the measurement minus the set point. With nbpts equal to
        /// 0, the result has no rows and resultats is not read.
        /// </summary>
        private Double[,] BuildOutputCurves(ILaserHead laserHead, Int32 nbpts, Boolean isValidation)
        {
            Double[,] result = new Double[nbpts, 3];
            for (Int32 i = 0; i < nbpts; i++)
            {
                result[i, 0] = resultats[i, 3];
                if (!isValidation)
                {
                    result[i, 1] = resultats[i, 5] - resultats[i, 3];
                    result[i, 2] = resultats[i, 5] - laserHead.AxisLinearization.DirectLinearization(resultats[i, 3]);
                }
                else
                {
                    result[i, 1] = 0;
                    result[i, 2] = resultats[i, 5] - resultats[i, 3];
                }
            }

            return result;
        }
    }

    /// <summary>
    /// Identity mapping: DirectLinearization and InverseLinearization return their input,
    /// NodeNumbers is never assigned and reads 0, and Chargement does nothing.
    /// </summary>
    class NullLinearization : ILinearization
    {
        public double DirectLinearization(double x)
        {
            return x;
        }

        public double InverseLinearization(double y)
        {
            return y;
        }

        public void Record()
        {
            throw new NotImplementedException();
        }

        public void Reset()
        {
            throw new NotImplementedException();
        }

        public int NodeNumbers { get; }

        public void Chargement()
        {

        }

        public void RecordLog(Boolean isVal, double[,] resultats, int nbpts, double offsetOrigineEtalon, double offsetCodeurOrigineEtalon, bool manu)
        {
            throw new NotImplementedException();
        }

        public void CalculCoefficientsPoly(double[,] resultats)
        {
            throw new NotImplementedException();
        }
    }
}
