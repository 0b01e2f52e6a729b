/*
 * Calibrates a laser head by driving its translation, rotation and tilt steppers until three
 * position-sensing cells all read close to zero. Run reads the three motors, sets up the sensor,
 * then repeats intermediateCalibration until it returns true, and finishes with finalCalibration.
 * intermediateCalibration runs three tilt scans from different translation and rotation offsets,
 * fits a linear model of where each cell is found, and moves the head to the solved position.
 * finalCalibration is a closed loop that alternates angular correction with translation centering.
 * The sensor readings from the last Acquire, lastXSteps, limitCnt and the translation-scan fields
 * are shared across these steps, and every progressUpdate call may abort the run by throwing
 * InterruptedException.
 */
using System;
using System.Collections.Generic;
using System.Threading;

using ZalvariaUtil;

using log4net;

using WelviMex.Hardware;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;

using MathNet.Numerics.LinearAlgebra;

using MidaTra.Exceptions;


namespace WelviMex.Services.Impl;
/// <summary> Calibrates a laser head, so it can align itself to the isocenter plane
/// </summary>
public class PlaneCalibrator : IPlaneCalibrator
{
    /// <summary>
    /// Only read in Run, where a bitwise AND with CouleurLaser.ROUGE picks the red or green label
    /// for the progress text.
    /// </summary>
    private readonly byte color;


    /// <summary>
    /// Sensor channel numbers for cells 0..2: the first two come from the first head configuration
    /// and the third from the second one. The same index is used for every smartSens call.
    /// </summary>
    private readonly int[]   chan = new int[3];
    /// <summary>
    /// Per-cell reversed-sensor flags, handed with chan to the PSDSmartSensor.
    /// </summary>
    private readonly bool[]  rev  = new bool[3];
    /// <summary>
    /// Marks which cells already have a tilt recorded in the current tilt scan; cleared by
    /// prepareTiltScan.
    /// </summary>
    private          bool[]  found = new bool[3];



    ///<summary>
    /// Activate or deactivate this flag if you don't want the mechanism to work in an unattended mode
    /// </summary>
    public bool disableUserInteraction { get; set; }

    /// <summary>
    /// Used for the tilt-scan translation offset, as the lower bound of Epsilon, and as the
    /// callback count passed to progressUpdate(int).
    /// </summary>
    private const    int                             Xshift          = 10;
    /// <summary>
    /// Rotation offset in motor steps for the third tilt scan of intermediateCalibration.
    /// </summary>
    private const    int                             RotShift        = 500;
    /// <summary>
    /// Scaled by 1000 / distFocus in centerOnCellUsingTilt; with distFocus 3000 the gain is 18 *
    /// 1000 / 3000 = 6 steps per unit of metric.
    /// </summary>
    private const    double                          TiltCentGain    = 18;
    private const    double                          TranslationGain = 1;
    private const    double                          RotationGain    = 0.75;
    private const    double                          TiltGain        = 1;
    private const    double                          cellHalfLength  = 3.0;
    /// <summary>
    /// Base scan step: converted to tilt steps in runTiltScan and halved for the translation scan.
    /// </summary>
    private const    int                             scanHop         = 6;
    /// <summary>
    /// Upper bound on cntTranslation; since the count starts at 2 and is checked after each
    /// increment, the translation scan throws on its 29th call.
    /// </summary>
    private const    int                             scanHopsMax     = 30;
    /// <summary>
    /// Sample and averaging counts passed to Acquire where a steadier reading is needed (Check and
    /// finalCalibration).
    /// </summary>
    private const    int                             ACQUISITIONSAMPLES  = 12;
    private const    int                             ACQUISITIONAVERAGED = 6;



    /// <summary>
    /// Convergence tolerance on each cell metric. Example: TargetRadius 5 gives Max(5, 10) * 3.0 /
    /// 1024 ≈ 0.029.
    /// </summary>
    private readonly double               Epsilon;
    /// <summary>
    /// Single context object reused for every progress callback and passed by reference, so the
    /// callback sees and may change the same instance.
    /// </summary>
    private          CalibrationProgressContext   cpContext = new();
    private readonly ISmartSensor         smartSens;
    /// <summary>
    /// True when the second configuration's Channel2 coincides with one of the first two channels;
    /// it chooses which of its channels and reversed flags become cell 2 and flips the sign of the
    /// tilt error in finalCalibration.
    /// </summary>
    private readonly bool                 othercell;
    /// <summary>
    /// 0 or 1: selects whether cell 0 or cell 1 supplies d4 in finalCalibration.
    /// </summary>
    private readonly int                  icelltilt;
    private readonly ILaserHead           head;
    private readonly CalibrationProgressDelegate progress;
    private readonly IStepper                    xMotor, tiltMotor, rotMotor;
    private readonly double                      distRot, distTilt, distFocus;
    /// <summary>
    /// Ratio CellDeport / CellsDist, applied to the cell 0–1 difference when forming d5.
    /// </summary>
    private readonly double                      laserYaw, TiltCorrectionFactor;

    /// <summary>
    /// Current translation step for CenterOnCellUsingTranslation: seeded by
    /// iniCenterOnCellUsingTranslation, then halved and reversed on overshoot or shrunk to the
    /// latest correction.
    /// </summary>
    private          int                         lastXSteps;
    /// <summary>
    /// Counts refused relative X moves; more than 5 asks the user. Reset at the start of
    /// finalCalibration and when the user picks Retry.
    /// </summary>
    private          int                         limitCnt;

    /// <summary>
    /// State of the back-and-forth translation scan, set by prepareTranslationScan and advanced on
    /// each runTranslationScan call.
    /// </summary>
    private          int                         savedTranslation;
    private          int                         dirTranslation;
    private          int                         cntTranslation;
    private          bool                        minStop, maxStop;

    // Constructeur
    public PlaneCalibrator(ILaserHead h, byte col, CalibrationProgressDelegate prog)
    {
        color    = col;
        head     = h;
        progress = prog;

        // Head configurations for this rail; indexes 0 and 1 are both read below, so at least two
        // entries are needed.
        var cfgPhantHeads = ServiceFactory.Instance.GetConfigurationService()
                                          .PhantomCommonConfig
                                          .GetHeadConfiguration(h.RailAdr);

        var cy1            = cfgPhantHeads[0].GenerateCyAlignConfig();
        var cy2            = cfgPhantHeads[1].GenerateCyAlignConfig();

        chan[0] = cy1.Channel1;
        chan[1] = cy1.Channel2;
        // Example: first config channels 1 and 2, second config Channel2 = 2 → othercell is true
        // and cell 2 takes the second config's Channel1.
        this.othercell = (cy2.Channel2 == chan[0]) || (cy2.Channel2 == chan[1]);
        chan[2] = othercell ? cy2.Channel1 : cy2.Channel2;
        // The second config's channel that is not cell 2 is matched against chan[0]: equal gives
        // 0, otherwise 1.
        this.icelltilt = ((othercell ? cy2.Channel2 : cy2.Channel1) == chan[0]) ? 0 : 1;

        Epsilon = Math.Max(cy1.TargetRadius, Xshift) * cellHalfLength / 1024.0;

        rev[0] = cy1.ReversedSensor1 != 0;
        rev[1] = cy1.ReversedSensor2 != 0;
        rev[2] = (othercell ? cy2.ReversedSensor1 : cy2.ReversedSensor2) != 0;

        smartSens = new PSDSmartSensor(chan, rev, cy1.FilterStrength);
        tiltMotor = head.Tilt;
        rotMotor  = head.Rotation;
        xMotor    = head.Translation;

        distRot   = cfgPhantHeads[0].CellsDist;
        distTilt  = cfgPhantHeads[1].CellsDist;
        distFocus = cfgPhantHeads[0].Focus;
        TiltCorrectionFactor = cfgPhantHeads[1].CellDeport / cfgPhantHeads[0].CellsDist;

        // A zero focus would divide by zero in the tilt step, the tilt gain and the translation
        // move, so 3000 is used instead.
        if (distFocus == 0)
            distFocus = 3000;

        laserYaw = cfgPhantHeads[0].LaserYaw;
    }

    /* ===================================================================== */
    #region Low Level Accessor

    /** @return true if no cell saturating (well inserted)
      */
    private bool DetectingOnAllCells()
    {
        // Success test of the final loop together with the Epsilon bounds.
        return smartSens.valid(0) && smartSens.valid(1) && smartSens.valid(2);
    }


    /// <summary>
    /// Success test for the scans and intermediate calibration; reaching it ends them early.
    /// </summary>
    private bool InLinearPartOfAllCells()
    {
        return smartSens.InLinearRange(0) && smartSens.InLinearRange(1) && smartSens.InLinearRange(2);
    }
    #endregion

    /* ===================================================================== */
    #region TILT SCAN


    /// <summary>
    /// Tilt scan support methods
    /// </summary>
    /// <param name="shiftmultiplier"></param>
    /// <param name="Rshift"></param>
    //------------------------------------------------------------------------
    private void prepareTiltScan(int shiftmultiplier, int Rshift)
    {
        // Each tilt scan starts with no cell found, so results of a previous scan are not reused.
        for (int i = 0; i < 3; i++)
            found[i] = false;

        // DoIt
        //   Translation
        int delta = (int)(Xshift * head.TranslationScale);
        int x;
        // If twice the offset does not fit on the rail, the head goes to a rail end instead: 0 for
        // negative or zero multiplier, RailMaxPasBruts for positive.
        if (2 * delta >= head.RailMaxPasBruts)
        {
            if (shiftmultiplier < 0)
                x = 0;
            else if (shiftmultiplier > 0)
                x = head.RailMaxPasBruts;
            else
                x = 0;
        }
        else
        {
            // Otherwise the offset is applied from the current position and clamped to [0,
            // RailMaxPasBruts].
            x = xMotor.ReadPosition() + shiftmultiplier * delta;
            x = Math.Min(x, head.RailMaxPasBruts);
            x = Math.Max(x, 0);
        }

        xMotor.GoTo(x);

        //   Rotation
        int r = rotMotor.ReadPosition() + Rshift;
        // If the rotation offset would leave the range, the offset is applied in the opposite
        // direction.
        if (rotMotor.IsOutOfNegativeRange(r) || rotMotor.IsOutOfPositiveRange(r))
            r = rotMotor.ReadPosition() - Rshift;

        rotMotor.GoTo(r);
    }

    /// <summary>
    /// runs the tilt scan
    /// </summary>
    /// <param name="res">Records the result of the scan</param>
    /// <exception cref="HardwareException"> if there are problems with the Mvt, or if the target wasn't found </exception>
    //------------------------------------------------------------------------
    private void runTiltScan(int[] res)
    {
        // Grows every pass so the zigzag around the start widens.
        int cnt = 1;
        bool[] wasValid = new bool[3];
        int hop = 1;
        // Tilt step per hop. Example: distFocus 3000, TiltScale 1000 → 6 / 3000 * 1000 = 2 steps.
        int step = (int)(scanHop / distFocus * head.TiltScale);

        // The positions "MIN" and "MAX" are considers as acceptable scan limits. So we will take into account
        // the first "MIN" or "MAX" but not the others.
        bool minstop = false, maxstop = false;
        while (true)
        {
            // Acquisition
            smartSens.Acquire();

            if (InLinearPartOfAllCells())
            {
                progressUpdate(" Cells found");
                return;
            }

            progressUpdate();


            // If a cell was detected in the previous loop, and is not currently detected,
            // then the laser was between the two, giving a wrong reading.
            // We won' retest for this one in the next loop.
            int tilt = tiltMotor.ReadPosition();

            for (int i = 0; i < 3; i++)
            {
                wasValid[i] = smartSens.valid(i);
            }

            for (int i = 0; i < 3; i++)
            {
                if (!found[i])
                {
                    // wasValid was copied from valid(i) just above, so this only fires if validity
                    // changes between the copy and this check.
                    if (wasValid[i] && !smartSens.valid(i))
                    {
                        // Returns to this pass's tilt and reacquires before testing the cell
                        // again.
                        tiltMotor.GoTo(tilt);
                        smartSens.Acquire();
                        progressUpdate();
                    }

                    // A valid cell is centred with the tilt; if that leaves every cell in its
                    // linear range the scan ends, otherwise the tilt reached is stored for that
                    // cell and it is not tested again.
                    if (smartSens.valid(i))
                    {
                        // Acquittement
                        if (centerOnCellUsingTilt(i))
                        {
                            progressUpdate(" Cells found");
                            return;
                        }

                        res[i]    = head.TiltFromMotor;
                        found[i] = true;
                    }
                }
            }

            // All three cells have a tilt recorded; enough for the model in
            // intermediateCalibration.
            if (found[0] && found[1] && found[2])
                break;

            // Before a limit, hop alternates sign and cnt grows, so with step 2 from P the tilt
            // goes P+2, P-2, P+4, P-4…. After a limit, the multiplier is 1 and hop is fixed away
            // from that limit, so the scan walks one step at a time toward the other limit.
            int move = tilt + step * hop * ((minstop | maxstop) ? 1 : cnt);
            if (tiltMotor.IsOutOfNegativeRange(move))
            {
                // No move is made on this pass; the next pass starts walking the other way.
                minstop = true;
                hop     = 1;
            }
            else if (tiltMotor.IsOutOfPositiveRange(move))
            {
                maxstop = true;
                hop     = -1;
            }
            else
            {
                tiltMotor.GoTo(move);
            }

            if (!minstop && !maxstop)
                hop *= -1;

            // Both limits reached without finding all cells: the loop ends and the exception below
            // is thrown.
            if (minstop & maxstop)
                break;

            cnt++;
        }

        if (!found[0] || !found[1] || !found[2])
        {
            progressUpdate("CELL NOT FOUND");
            throw new HardwareException(Messages.Exception_CelFanNonDet);
        }
    }

    /// <summary>
    /// uses the tilt to center on a cell
    /// </summary>
    /// <param name="ncell"> cell number (0,1,2)</param>
    /// <exception cref="HardwareException"> in case the movement is impossible, or if the target can't be found</exception>
    /// <returns> TRUE if the cells are OK, FALSE if the target wasn't found</returns>
    //------------------------------------------------------------------------
    private bool centerOnCellUsingTilt(int ncell)
    {
        // Initialisation
        smartSens.Acquire();

        // Converts the cell metric into tilt steps; see TiltCentGain for a worked value.
        double k = TiltCentGain * 1000 / distFocus;
        int    correction;

        // The first correction also seeds the step size.
        correction = (int)(smartSens.metric(ncell) * k);

        int step = correction;

        progressUpdate($"({chan[ncell]})..");


        // Stops when the cell is lost, or the step or correction rounds to zero.
        while (smartSens.valid(ncell) && step != 0 && correction != 0)
        {
            progressUpdate();
            correction = (int)(smartSens.metric(ncell) * k);
            // A sign change means the last move overshot: the step is halved and reversed, or the
            // loop stops once it is below 2. Example: step 12, correction -5 → step -6, then
            // shrunk to -5.
            if (Math.Sign(correction) * Math.Sign(step) < 0)
            {
                // Saturation
                if (Math.Abs(step) < 2)
                    break;
                step = -step / 2;
            }

            if (Math.Abs(correction) < Math.Abs(step))
                step = correction;

            // Direction depends on InvertedTilt; a refused move aborts the calibration.
            if (!tiltMotor.GoToRelative(head.InvertedTilt ? step : -step))
                throw new HardwareException(Messages.Exception_TiltOrRotImpossible);

            smartSens.Acquire();
            if (InLinearPartOfAllCells())
            {
                return true;
            }
        }


        // Losing the cell is an error; otherwise false tells runTiltScan to record the tilt
        // reached.
        if (!smartSens.valid(ncell))
            throw new HardwareException(Messages.Exception_CelFanNonDet);

        progressUpdate("OK  ");
        // Gives the callback three extra calls; any request to stop there is ignored.
        progressUpdate(4);
        return false;
    }

    /// <summary>
    /// Performs the tilt scan
    /// </summary>
    /// <param name="shiftmultiplier"></param>
    /// <param name="Rshift"></param>
    /// <param name="res"></param>
    /// <param name="xpos"></param>
    /// <param name="rotpos"></param>
    /// <param name="nsc"></param>
    //------------------------------------------------------------------------
    private void tiltScan(int    shiftmultiplier, int   Rshift, int[] res, out int xpos, out int rotpos, int nsc)
    {
        progressUpdate($"{Environment.NewLine}Geometry {nsc}.. ");

        prepareTiltScan(shiftmultiplier, Rshift);

        runTiltScan(res);

        // Positions reported after the scan are the inputs of the linear model in
        // intermediateCalibration.
        rotpos = head.RotationFromMotor;
        xpos   = head.XFromEncoderRounded;
    }
    #endregion

    /* ===================================================================== */
    #region Calibration

    ///<summary> performs the full calibration
    ///</summary>
    ///<returns>the calibration</returns>
    public Calibration Run()
    {
        // Motor states are read before the sensor is set up and the calibration starts.
        xMotor.ReadDevice();
        rotMotor.ReadDevice();
        tiltMotor.ReadDevice();
        smartSens.Setup();

        progressUpdate(Environment.NewLine + head.TypeTete + " " + ((color & CouleurLaser.ROUGE) != 0 ? Messages.CouleurLaser_Rou : Messages.CouleurLaser_Ver) + Environment.NewLine);

        // intermediateCalibration returns false only after the user chose Retry for an unreachable
        // translation, so the scan is repeated; Cancel throws instead.
        while (!intermediateCalibration())
            ;

        return finalCalibration();
    }

    ///<summary> Runs the fine calibration checking loop
    /// </summary>
    /// <param name="useTranslation">true if we want to include the coding checking need for the translation</param>
    ///<returns>dictionary between positions (0,1,2) and residues</returns>
    public IDictionary<int, double> Check(bool useTranslation)
    {
        IDictionary<int, double> residues = new Dictionary<int, double>();
        smartSens.Setup();
        // Start position, used as the reference for each cell's offset and restored at the end.
        int xini = head.XFromEncoderRounded;

        if (useTranslation) //--Very long, for column/gantry aligbnment
        {
            // Each cell is centred in turn with the translation alone and its residue recorded.
            for (int i = 0; i < 3; i++)
            {
                smartSens.Acquire(ACQUISITIONSAMPLES, ACQUISITIONAVERAGED);
                iniCenterOnCellUsingTranslation(smartSens.metric(i));
                do
                {
                    // progressUpdate(int) returns true if the callback asked to stop during its
                    // extra calls.
                    if (progressUpdate(Xshift))
                        throw new InterruptedException();

                    smartSens.Acquire(ACQUISITIONSAMPLES, ACQUISITIONAVERAGED);
                }
                while (!CenterOnCellUsingTranslation(smartSens.metric(i), out _));



                // Translation travelled in steps, sign-corrected for an inverted axis.
                double dx = head.XFromEncoderRounded - xini;
                if (head.InvertedX)
                    dx = -dx;


                double dzsens = smartSens.metric(i);
                // Residue keyed by chan[i] - 1: remaining metric minus the distance moved.
                // Example: dx 200, XScale 100 → 2; metric 2.05 gives 0.05.
                residues.Add(chan[i] - 1,
                    dzsens - dx/head.XScale);

            }

            head.XMoveToSafe(xini, null);
        }
        else // X not used for alignment: faster check
        {
            // Fast path: one acquisition, and only valid cells get a residue, keyed by chan[i].
            smartSens.Acquire();
            for (int i = 0; i < 3; i++)
                if (smartSens.valid(i))
                    residues.Add(chan[i], smartSens.metric(i));
        }

        if (progressUpdate(Xshift))
            throw new InterruptedException();

        return residues;
    }

    //-------------------------------------------
    private void iniCenterOnCellUsingTranslation(double dist)
    {
        // Example: dist 0.5, TranslationScale 200, gain 1 → 100 steps.
        lastXSteps = (int)(dist * head.TranslationScale * TranslationGain);
    }

    /// <summary>
    /// Centers the laser on the axis, acts using the translation axis
    /// </summary>
    /// <param name="dist"></param>
    /// <param name="moved"></param>
    /// <exception cref="HardwareException"></exception>
    /// <returns></returns>
    //-------------------------------------------
    private bool CenterOnCellUsingTranslation(double dist, out bool moved)
    {
        moved = false;

        int tr = (int)(dist * head.TranslationScale * TranslationGain);

        // Done when the correction rounds to zero, the step has shrunk to zero, or the metric is
        // within Epsilon.
        if (tr == 0 || lastXSteps == 0 || Math.Abs(dist) <= Epsilon)
            return true;

        // Saturation
        if (Math.Sign(tr) * Math.Sign(lastXSteps) < 0)
        {
            if (Math.Abs(lastXSteps) <= 1)
                return true;

                lastXSteps = -lastXSteps / 2;
        }

        if (Math.Abs(tr) < Math.Abs(lastXSteps))
            lastXSteps = tr;

        moved = true;

        // Possible StepError - move back to center and interrupt calibration
        if (!xMotor.GoToRelative(head.InvertedX ? lastXSteps : -lastXSteps))
        {
            limitCnt++;
            if (limitCnt > 5)
                askUserToMoveLaserBox();
            return true;
        }

        return false;
    }

    /// <summary>
    /// Prepares the translational scan
    /// </summary>
    private void prepareTranslationScan()
    {
        // Centre of the scan; offsets are taken from it, not from the current position.
        savedTranslation = xMotor.ReadPosition();
        dirTranslation   = 1;
        cntTranslation   = 2;
        minStop          = false;
        maxStop          = false;
    }

    /// <summary>
    /// runs the translational scan for the RQA
    /// </summary>
    /// <exception cref="HardwareException"></exception>
    private void runTranslationScan()
    {
        // cntTranslation / 2 is integer division, so each offset size is used twice with
        // alternating sign. Example: half hop 3, TranslationScale 100 → +300, -300, +600, -600
        // around the start.
        int move = savedTranslation + (int)(scanHop / 2.0 * head.TranslationScale * dirTranslation * (cntTranslation / 2));
        if (xMotor.IsOutOfNegativeRange(move))
        {
            minStop          = true;
            dirTranslation = 1;
        }
        else if (xMotor.IsOutOfPositiveRange(move))
        {
            maxStop          = true;
            dirTranslation = -1;
        }
        else
            xMotor.GoTo(move);

        if (!minStop && !maxStop)
            dirTranslation *= -1;

        cntTranslation++;

        // Limits the scan to a bounded number of hops.
        if (cntTranslation > scanHopsMax)
            throw new HardwareException(Messages.Exception_CelFanNonDet);

        // Both rail ends reached: the user is asked to move the laser box, or an exception ends
        // the run.
        if (minStop && maxStop)
            askUserToMoveLaserBox();
    }

    private Calibration finalCalibration()
    {
        xMotor.ReadDevice();
        rotMotor.ReadDevice();
        tiltMotor.ReadDevice();
        printDistances();
        progressUpdate($"   X         ROT         TILT" + Environment.NewLine);

        // State machine: 0 angular correction, 1 choose between scan and centering, 2 translation
        // scan, 3 translation centering.
        int cnt = 0;
        limitCnt = 0;

        // Runs until every cell is valid and each metric is within Epsilon.
        while (!DetectingOnAllCells() || Math.Abs(smartSens.metric(0)) > Epsilon ||
               Math.Abs(smartSens.metric(1)) > Epsilon || Math.Abs(smartSens.metric(2)) > Epsilon)
        {
            progressUpdate();
            double d1 = smartSens.metric(0),
                   d2 = smartSens.metric(1),
                   d3 = smartSens.metric(2);

            // d4 is the cell paired with cell 2 for tilt; d5 adds the CellDeport-based correction
            // of the cell 0–1 difference.
            double d4 = icelltilt == 0 ? d1 : d2;
            double d5 = d4 + (d2 - d1) * TiltCorrectionFactor;

            switch (cnt)
            {
                case 0:
                    if (!DetectingOnAllCells())
                        throw new HardwareException(Messages.Exception_CelFanNonDet);
                    // Rotation error from the cell 0–1 difference, tilt error from d5 against cell
                    // 2, each divided by its cell distance.
                    double thrb = (d2 - d1) / distRot;
                    double tilt = (d5 - d3) / distTilt;

                    if (othercell)
                        tilt = -tilt;

                    // Rotates the two errors by LaserYaw degrees into motor axes; with yaw 0 they
                    // are used unchanged.
                    double degr = laserYaw * Math.PI / 180;
                    double thb2 = thrb * Math.Cos(degr) - tilt * Math.Sin(degr);
                    double tlt2 = thrb * Math.Sin(degr) + tilt * Math.Cos(degr);

                    int rot = (int)(head.RotationScale * thb2 * RotationGain);
                    int til = (int)(head.TiltScale * tlt2 * TiltGain);

                    MoveAngleMotor(rotMotor, rot);
                    MoveAngleMotor(tiltMotor, head.InvertedTilt ? til : -til);

                    // Translation compensating the tilt error projected over the focus distance.
                    int x = (int)(tilt * distFocus * head.TranslationScale * TranslationGain);
                    // All three moves are started before waiting, so they run together.
                    xMotor.GoToNoWaitRelative(head.InvertedX ? -x : x);
                    xMotor.WaitDone();
                    tiltMotor.WaitDone();
                    rotMotor.WaitDone();
                    progressUpdate($"   {head.XFromEncoderRounded,5}       {rot,5}       {til,5}{Environment.NewLine}");
                    cnt = 1;
                    break;

                case 1:
                    if (!DetectingOnAllCells())
                    {
                        prepareTranslationScan();
                        cnt = 2;
                    }
                    else
                    {
                        // Seed the translation step from the mean of the paired cells.
                        iniCenterOnCellUsingTranslation((d4 + d3) / 2);
                        cnt = 3;
                    }
                    break;
                case 2:
                    if (!DetectingOnAllCells())
                        runTranslationScan();
                    else
                    {
                        iniCenterOnCellUsingTranslation((d4 + d3) / 2);
                        cnt = 3;
                    }
                    break;
                case 3:
                    if (!DetectingOnAllCells())
                        throw new HardwareException(Messages.Exception_CelFanNonDet);
                    // Once centred, return to angular correction for another pass.
                    if (CenterOnCellUsingTranslation((d4 + d3) / 2, out _))
                        cnt = 0;

                    break;
                default:
                    cnt = 0;
                    break;
            }

            // New averaged reading for the loop condition and the next pass.
            smartSens.Acquire(ACQUISITIONSAMPLES, ACQUISITIONAVERAGED);
        }


        progressUpdate(5);
        Calibration result = new Calibration(head.XFromEncoderRounded, head.TiltFromMotor, head.RotationFromMotor);
        progressUpdate(Environment.NewLine + $"Final calibration {result.X,5} {result.Tilt,5} {result.Rotation,5}");
        printDistances();

        // Pause before returning.
        Thread.Sleep(500);

        return result;
    }

    //----------------------------------------------------------
    private void MoveAngleMotor(IStepper motor, int steps)
    {
        // Zero steps is skipped; a refused move waits for the motor, then aborts.
        if (steps == 0)
            return; //Nothing to do;
        if (!motor.GoToNoWaitRelative(steps))
        {
            motor.WaitDone();
            throw new HardwareException(Messages.Exception_TiltOrRotImpossible);
        }
    }

    private void printDistances()
    {
        progressUpdate(
            Environment.NewLine +
            $"Distance to center : ({chan[0]})={smartSens.metric(0):0.00}mm  ({chan[1]})={smartSens.metric(1):0.00}mm  ({chan[2]})={smartSens.metric(2):0.00}mm" +
            Environment.NewLine);
    }
    #endregion

    /// <summary>
    /// Progress updates.
    /// Invoke the progress callback if a progress has been given, else does nothing
    /// </summary>
    /// <param name="s"></param>
    /// <exception cref="InterruptedException"></exception>
    //--------------------------------------------------------
    private void progressUpdate(string s = "")
    {
        // Without a callback nothing is reported; a callback returning true aborts via
        // InterruptedException.
        if (progress == null) return;

        // Snapshot of the motor positions and each cell's status for the callback.
        cpContext.PosMoteur1 = head.XFromEncoderRounded;
        cpContext.PosMoteur2 = head.TiltFromMotor;
        cpContext.PosMoteur3 = head.RotationFromMotor;

        for (int i = 0; i < 3; i++)
            cpContext.CyAlignStatus.Set(i, smartSens.CellChannels[i], smartSens.valid(i), smartSens.metric(i));

        cpContext.Fil = s;

        if (progress(ref cpContext)) throw new InterruptedException();
    }

    /// <summary>
    /// Calls the callback once through progressUpdate(), which may throw, then n - 1 more times,
    /// returning true on the first request to stop instead of throwing.
    /// </summary>
    private bool progressUpdate(int n)
    {
        if (progress == null) return false;

        progressUpdate();

        for (int i = 1; i < n; i++)
        {
            if (progress(ref cpContext))
                return true;
        }

        return false;
    }

    //-----------------------------------------------------
    private bool intermediateCalibration()
    {

        // Initialization
        smartSens.Acquire();

        if (InLinearPartOfAllCells())
            // Everything's cool.
            return true;

        progressUpdate(Environment.NewLine + "Laser not hitting cell(s), starting intermediate calibration .. ");

        int[] alpha = new int[3];
        int xidyn1, rdyn1;
        // Three scans: translation shifted negative, shifted positive, then rotation shifted by
        // RotShift; each may end early when all cells reach their linear range.
        tiltScan(-1, 0, alpha, out xidyn1, out rdyn1, 1);
        if (InLinearPartOfAllCells())
            return true;

        int[] theta = new int[3];
        int xidyn2, rdyn2;
        tiltScan(1, 0, theta, out xidyn2, out rdyn2, 2);
        if (InLinearPartOfAllCells())
            return true;

        int[] delta = new int[3];
        int xidyna, rdyna;
        tiltScan(0, RotShift, delta, out xidyna, out rdyna, 3);
        if (InLinearPartOfAllCells())
            return true;

        // Solve for the match of cell position x cell nb
        Matrix<double> a   = Matrix<double>.Build.Dense(3, 3);
        a[0, 0] = 1; a[1, 0] = 1; a[2, 0] = 1;
        a[0, 1] = xidyn1; a[1, 1] = xidyn2; a[2, 1] = xidyna;
        a[0, 2] = rdyn1;  a[1, 2] = rdyn2;  a[2, 2] = rdyna;

        Matrix<double> b = Matrix<double>.Build.Dense(3, 1);
        b[0, 0] = alpha[0]; b[1, 0] = theta[0]; b[2, 0] = delta[0];
        Matrix<double> c = a.Solve(b);

        b[0, 0]                     = alpha[1]; b[1, 0] = theta[1]; b[2, 0] = delta[1];
        Matrix<double> d = a.Solve(b);
        b[0, 0]                     = alpha[2]; b[1, 0] = theta[2]; b[2, 0] = delta[2];
        Matrix<double> e = a.Solve(b);

        Matrix<double> m = Matrix<double>.Build.Dense(3, 3);
        // Solves c1·X + c2·R − T = −c0 for all three cells, giving the X (index 0), rotation (1)
        // and tilt (2) where every model predicts the same tilt.
        m[0, 0] = c[1, 0]; m[0, 1] = c[2, 0]; m[0, 2] = -1;
        m[1, 0] = d[1, 0]; m[1, 1] = d[2, 0]; m[1, 2] = -1;
        m[2, 0] = e[1, 0]; m[2, 1] = e[2, 0]; m[2, 2] = -1;

        Matrix<double> k = Matrix<double>.Build.Dense(3, 1);
        k[0, 0] = -c[0, 0]; k[1, 0] = -d[0, 0]; k[2, 0] = -e[0, 0];
        Matrix<double> tetab = m.Solve(k);

        progressUpdate(Environment.NewLine + $"Intermediate calibration {(int)tetab[0, 0]} {(int)tetab[2, 0]} {(int)tetab[1, 0]}");

        // Check if within mechaniccal range
        bool outtilt = tetab[2, 0] < head.tiltStepsMin || tetab[2, 0] > head.tiltStepsMax;
        bool outrot  = tetab[1, 0] < head.rotStepsMin || tetab[1, 0] > head.rotStepsMax;

        if (outtilt | outrot)
        {
            if (outtilt)
                progressUpdate(Environment.NewLine + "Tilt over range, unreachable");

            if (outrot)
                progressUpdate(Environment.NewLine + "Rotation over range, unreachable");
            throw new HardwareException(Messages.Exception_TiltOrRotImpossible);
        }

        // Move
        if (tetab[0, 0] < head.XStepsMin || tetab[0, 0] > head.XStepsMax)
        {
            progressUpdate(Environment.NewLine + "Translation over range, unreachable");
            Calibration calib = new Calibration(0, (int)tetab[2, 0], (int)tetab[1, 0]);
            head.GoToCalibration(calib);
            askUserToMoveLaserBox();
            return false;
        }

        // Solved position applied, then the sensor is read again for the next stage.
        Calibration calibr = new Calibration((int)tetab[0, 0], (int)tetab[2, 0], (int)tetab[1, 0]);
        head.GoToCalibration(calibr);
        smartSens.Acquire();
        progressUpdate(4);
        return true;
    }
    //-------------------------------------------------
    private void askUserToMoveLaserBox()
    {
        // Message used both for the dialog and for the exception when the user cancels or
        // interaction is disabled.
        string errm = string.Format(Messages.Exception_PosHorsLimite, head.TypeTete);

        if (!disableUserInteraction)
        {
            // The translation is centred before the dialog.
            xMotor.GoTo(xMotor.MiddleOfRange);
            progressUpdate();

            string err = Messages.Exception_XImpossible;
            log.Error(head.TypeTete + " : " + err);
            if (System.Windows.Forms.MessageBox.Show(string.Format(err, errm), head.TypeTete, System.Windows.Forms.MessageBoxButtons.RetryCancel) == System.Windows.Forms.DialogResult.Retry)
            {
                // Retry clears the refused-move count and lets the caller continue.
                limitCnt=0;
                return;
            }
        }
        throw new HardwareException(errm);
    }
    private static readonly ILog log = LogManager.GetLogger(typeof(PlaneCalibrator));
}
