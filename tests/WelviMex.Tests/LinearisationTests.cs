/*
 * Tests LegacyLinearization on head 1 of the shared started system. It checks that the polynomial
 * fit follows the set and measured points and that its inverse finds a set point back. It checks
 * that Record writes a file that Chargement reads back, with the older Etalonnage file as a
 * fallback. It also checks that HitSystem's calibration reload changes where the head physically
 * goes for the same IEC position. Every test that writes into Config removes the calibration files
 * in finally, and the start test also reloads and moves back to zero, so later tests see an
 * uncalibrated head at the origin.
 */
using System.Globalization;
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Services;

namespace WelviMex.Tests;

/// <summary>
/// The axis linearisation's rules: the fit and its inverse, the AxisCalib file and its legacy
/// fallback, and the start's loading of a saved file, which moves where a head goes.
/// </summary>
[Collection("started system")]
public class LinearisationTests
{
    private static readonly ILaserHead Head = HitSystem.Instance.TetesMap[1];
    /// <summary>
    /// The file Record writes for this head, as the second test checks, and the first one
    /// Chargement looks for.
    /// </summary>
    private static readonly string SavedFile = Path.Combine("Config", "AxisCalib_1.cfg");

    /// <summary>Set points in column 3 and measured positions in column 5, as the runs fill them.</summary>
    private static double[,] Points(Func<double, double> measured, params double[] setPoints)
    {
        // Six columns because the runs use indices up to 5; the columns not set here stay zero.
        var points = new double[setPoints.Length, 6];
        for (var i = 0; i < setPoints.Length; i++)
        {
            points[i, 3] = setPoints[i];
            points[i, 5] = measured(setPoints[i]);
        }
        return points;
    }

    private static void RemoveSavedFiles()
    {
        // The trailing * also catches any file whose name extends AxisCalib_1.cfg, and
        // Etalonnage_*.cfg covers the legacy file for any head type.
        foreach (var file in Directory.GetFiles("Config", "AxisCalib_1.cfg*").Concat(Directory.GetFiles("Config", "Etalonnage_*.cfg")))
            File.Delete(file);
    }

    [Fact]
    public void FitFollowsTheMeasuresAndInverseFindsTheSetPointBack()
    {
        var lin = new LegacyLinearization(Head);
        // Before any fit, the linearisation is the identity in both directions.
        Assert.Equal(120.0, lin.DirectLinearization(120.0));
        Assert.Equal(120.0, lin.InverseLinearization(120.0));

        lin.CalculCoefficientsPoly(Points(x => 0.5 + 1.002 * x + 1e-5 * x * x, -340, -200, -60, 0, 80, 210, 340));
        // 0.5 + 1.002 * 75 + 1e-5 * 5625 = 75.70625, compared to three decimals.
        Assert.Equal(0.5 + 1.002 * 75 + 1e-5 * 75 * 75, lin.DirectLinearization(75), 3);
        // The round trip through both directions must land within 0.02 of the start value.
        Assert.InRange(lin.InverseLinearization(lin.DirectLinearization(-123.4)), -123.42, -123.38);
        // 5000 lies far outside the fitted span of -340 to 340, and the inverse answers with the
        // -99999 sentinel.
        Assert.Equal(-99999, lin.InverseLinearization(5000));

        // Three points fit a parabola through them; the higher terms stay zero.
        lin.CalculCoefficientsPoly(Points(x => 2 * x + 1 + 0.001 * x * x, -100, 0, 100));
        // 2 * 50 + 1 + 0.001 * 2500 = 103.5, exact to six decimals because three points fix a
        // parabola.
        Assert.Equal(2 * 50 + 1 + 0.001 * 2500, lin.DirectLinearization(50), 6);
    }

    [Fact]
    public void RecordWritesTheFileThatLoadsBackAndTheLegacyFileIsReadInScaledUnits()
    {
        var legacy = Path.Combine("Config", $"Etalonnage_{Head.TypeTete}.cfg");
        try
        {
            var lin = new LegacyLinearization(Head);
            lin.CalculCoefficientsPoly(Points(x => 1.01 * x + 0.5, -300, -100, 100, 300));
            lin.Record();
            // Record writes "Coeffs" and six coefficients separated by semicolons, constant term
            // first, in invariant culture.
            var parts = File.ReadAllText(SavedFile).Split(';');
            Assert.Equal(7, parts.Length);
            Assert.Equal("Coeffs", parts[0]);
            Assert.Equal(0.5, double.Parse(parts[1], CultureInfo.InvariantCulture), 6);
            Assert.Equal(1.01, double.Parse(parts[2], CultureInfo.InvariantCulture), 6);

            var loaded = new LegacyLinearization(Head);
            loaded.Chargement();
            // 1.01 * 100 + 0.5 = 101.5.
            Assert.Equal(101.5, loaded.DirectLinearization(100), 6);
            // A hand-written file with decimal commas still loads: 0.25 + 1.02 * 100 = 102.25.
            File.WriteAllText(SavedFile, "Coeffs;0,25;1,02;0;0;0;0");
            loaded.Chargement();
            Assert.Equal(102.25, loaded.DirectLinearization(100), 6);

            // Legacy coefficients are in XScale units (100 per mm): 50 + 1.01 x becomes 0.5 + 1.01 x.
            File.Delete(SavedFile);
            // The legacy file is read here only because the AxisCalib file was just deleted.
            File.WriteAllText(legacy, "Coeffs;50;1.01;0;0;0;0");
            loaded.Chargement();
            Assert.Equal(101.5, loaded.DirectLinearization(100), 6);

            File.Delete(legacy);
            // With neither file present, Chargement drops the earlier coefficients and returns to
            // the identity.
            loaded.Chargement();
            Assert.Equal(100.0, loaded.DirectLinearization(100));
        }
        finally
        {
            RemoveSavedFiles();
        }
    }

    [Fact]
    public void StartLoadsTheSavedLinearisationAndTheHeadGoesElsewhereForTheSameIecPosition()
    {
        var move = ServiceFactory.Instance.GetDeplacementService();
        try
        {
            move.Deplacement(new Position(100, 0, 0));
            // Baseline head reading for IEC X = 100 with no calibration file.
            var plain = Head.readXMetric();

            File.WriteAllText(SavedFile, "Coeffs;0.5;1.01;0;0;0;0");
            // Reloading the calibration picks up the file just written for head 1.
            HitSystem.Instance.ChargementEtalonnage();
            move.Deplacement(new Position(100, 0, 0));
            // 1.01 x + 0.5 reaches 100 mm past the calibration point 100 / 1.01 mm past it.
            Assert.InRange(Head.readXMetric() - plain, 100 / 1.01 - 100 - 0.06, 100 / 1.01 - 100 + 0.06);
            // The service still reports about 100, so only the raw head reading moved: 100 / 1.01
            // - 100 ≈ -0.99 mm.
            Assert.InRange(move.getCurrentPosition(Head), 99.9, 100.1);
        }
        finally
        {
            RemoveSavedFiles();
            // Reloading after the file is deleted returns head 1 to the identity for later tests.
            HitSystem.Instance.ChargementEtalonnage();
            move.Deplacement(new Position(0, 0, 0));
        }
    }
}
