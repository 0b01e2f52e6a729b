/*
 * Runs a blocking hardware self-test that sweeps one motor type on every head with PresenceTete
 * set through 21 positions, writing measured positions to a timestamped CSV file under log/.
 * TestRail, TestTeta and TestPhi only choose the motor type for TestGenerique. The caller's
 * progress delegate is kept in a field; Progress stores the last values so the motor-wait callback
 * and the pause loop can keep reporting them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using WelviMex.Hardware;
using WelviMex.Hardware.Impl;

namespace WelviMex.Services.Impl;

internal class AutoTestService : IAutoTestService
{
    private AutoTestProgressDelegate _progress;
    private int _lastMin;
    private int _lastMax;
    private int _lastValue;
    private readonly int STEP_INTERVAL = 2000;

    private void TestGenerique(AutoTestProgressDelegate progress, TypeMoteurEnum typeMoteur)
    {
        // The log folder must already exist, since StreamWriter does not create directories; a
        // second run in the same minute overwrites the earlier file.
        var tw = new StreamWriter("log/HWTest-" + DateTime.Now.ToString("yyyyMMddHHmm") + ".csv");
        try
        {
            var stepCount = 1;
            _progress = progress;
            var atc = new WaitingCallbackDelegate(AttenteDisponibiliteCallback);
            var tetes = HitSystem.Instance.TetesMap.Values.Where(x => x.PresenceTete).ToList();
            // The header holds the motor type, then each head's type written twice above its two
            // data columns, a blank line, and a motor;delta title pair per head.
            tw.WriteLine(typeMoteur);
            foreach (var t in tetes)
            {
                tw.Write("{0};{0};", t.TypeTete);
            }

            tw.Write(tw.NewLine);
            tw.WriteLine(string.Empty);
            foreach (var t in tetes)
            {
                tw.Write("motor;delta;");
            }

            tw.Write(tw.NewLine);
            tw.WriteLine(string.Empty);
            // Twenty-one steps in all: the move to 0, then 5 + 10 + 5 sweep steps, with stepCount
            // reaching 21 on the last.
            Progress(0, 21, 0);
            // Every head is commanded before any is waited on, so the heads move together.
            tetes.ForEach(x => { x.MoveSelectedAxisTo(typeMoteur, 0, atc); });
            tetes.ForEach(x => { x.AttenteDisponibilite(typeMoteur, atc); });
            Progress(0, 21, stepCount++);
            AttenteStep();
            RecordPositions(tetes, tw);
            // From 0 toward the minimum in fifths; with a minimum of -1000 the targets are -200,
            // -400, up to -1000.
            for (var step = 1; step <= 5; step++)
            {
                tetes.ForEach(x =>
                {
                    x.MoveSelectedAxisTo(typeMoteur,
                        x.GetMinPasRelatifs(typeMoteur) * step / 5,
                        atc);
                });
                tetes.ForEach(x => { x.AttenteDisponibilite(typeMoteur, atc); });
                Progress(0, 21, stepCount++);
                AttenteStep();
                RecordPositions(tetes, tw);
            }

            // Minimum to maximum in tenths; with -1000 and 1000, step 3 targets -1000 + 2000 * 3 /
            // 10 = -400 and step 10 reaches 1000.
            for (var step = 1; step <= 10; step++)
            {
                tetes.ForEach(x =>
                {
                    x.MoveSelectedAxisTo(typeMoteur,
                        x.GetMinPasRelatifs(typeMoteur) + ((x.GetMaxPasRelatifs(typeMoteur) -
                                                            x.GetMinPasRelatifs(typeMoteur)) *
                                                           step / 10),
                        atc);
                });
                tetes.ForEach(x => { x.AttenteDisponibilite(typeMoteur, atc); });
                Progress(0, 21, stepCount++);
                AttenteStep();
                RecordPositions(tetes, tw);
            }

            // Back from the maximum to 0; step 1 targets 4/5 of the maximum and step 5 targets 0.
            for (var step = 1; step <= 5; step++)
            {
                tetes.ForEach(x =>
                {
                    x.MoveSelectedAxisTo(typeMoteur,
                        x.GetMaxPasRelatifs(typeMoteur) * (5 - step) / 5,
                        atc);
                });
                tetes.ForEach(x => { x.AttenteDisponibilite(typeMoteur, atc); });
                Progress(0, 21, stepCount++);
                AttenteStep();
                RecordPositions(tetes, tw);
            }
        }
        finally
        {
            tw?.Dispose();
        }
    }

    /// <summary>
    /// Writes one CSV row with two columns per head. A translation reading of 1200, middle 1000 and
    /// scale 2 give pX 100; an encoder value of 210 with XScale 2 gives 105, so delta is 5.
    /// </summary>
    private static void RecordPositions(List<ILaserHead> tetes, TextWriter tw)
    {
        try
        {
            // Mesure de ce que la tete pense etre sa position par rapport au codeur absolu
            // electronique
            foreach (var tete in tetes)
            {
                //Rail - position electronique du codeur absolu en PAS
                var pX = (tete.Translation.ReadPosition() - tete.Translation.MiddleOfRange) /
                         tete.TranslationScale;

                // Rail - codeur optique - position electronique du codeur absolu en PAS
                double deltaX =
                    ((tete.XFromEncoderRounded / tete.XScale) - pX);

                tw.Write($"{pX};{deltaX};");
            }

            tw.WriteLine(string.Empty);
        }
        catch (Exception)
        {
            // The row is still ended, so the next step starts a line of its own.
            tw.WriteLine(string.Empty);
        }
    }

    public void TestRail(AutoTestProgressDelegate progress)
    {
        TestGenerique(progress, TypeMoteurEnum.RailX);
    }

    public void TestTeta(AutoTestProgressDelegate progress)
    {
        TestGenerique(progress, TypeMoteurEnum.Teta);
    }

    public void TestPhi(AutoTestProgressDelegate progress)
    {
        TestGenerique(progress, TypeMoteurEnum.Phi);
    }

    private void Progress(int min, int max, int value)
    {
        _lastMin = min;
        _lastMax = max;
        _lastValue = value;
        _progress(min, max, value);
    }

    /// <summary>
    /// Passed to the heads as the wait callback; it re-reports the last progress values and returns
    /// whatever the delegate returns.
    /// </summary>
    private bool AttenteDisponibiliteCallback()
    {
        return _progress(_lastMin, _lastMax, _lastValue);
    }

    /// <summary>
    /// Holds for STEP_INTERVAL (2000 ms), calling the delegate with the last values about every 200
    /// ms; its return value is ignored here.
    /// </summary>
    private void AttenteStep()
    {
        DateTime wakeup = DateTime.Now.AddMilliseconds(STEP_INTERVAL);
        while (DateTime.Now < wakeup)
        {
            _progress(_lastMin, _lastMax, _lastValue);
            Thread.Sleep(200);
        }
    }
}
