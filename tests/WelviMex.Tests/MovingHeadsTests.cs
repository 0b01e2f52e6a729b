/*
 * Exercises the movement service on the shared started system. It covers laser origin shifts and
 * how they read in other coordinate systems, and the sentinel reading when an axis's heads
 * disagree or one is offline. It also covers the axis limits, and the day's CSV movement log with
 * the PDF report built from it. Helpers compare each IEC axis within 0.2 mm, switch HitSystem's
 * coordinate system only for the length of a check, and read the last line of today's log. Each
 * test resets the laser origin and moves back to zero in finally, so the next one starts from the
 * origin.
 */
using iTextSharp.text.pdf;
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Properties;
using WelviMex.Services;

namespace WelviMex.Tests;

[Collection("started system")]
public class MovingHeadsTests
{
    private readonly IHitSystem system = HitSystem.Instance;
    private readonly IDeplacementService service = ServiceFactory.Instance.GetDeplacementService();
    private readonly IControleQualiteService qa = ServiceFactory.Instance.CreateControleQualiteService();

    private static void Near(double expected, double actual) => Assert.InRange(actual, expected - 0.2, expected + 0.2);

    private void AssertAt(double x, double y, double z)
    {
        Near(x, service.getCurrentPosition(AxeEnum.X));
        Near(y, service.getCurrentPosition(AxeEnum.Y));
        Near(z, service.getCurrentPosition(AxeEnum.Z));
    }

    private void InFrame(string coordinateSystem, Action check)
    {
        var saved = system.CoordinateSystem;
        system.CoordinateSystem = coordinateSystem;
        // Restoring in finally keeps a failed assertion from leaving the shared system in another
        // frame.
        try { check(); } finally { system.CoordinateSystem = saved; }
    }

    private static string LogDir => ServiceFactory.Instance.CreateArchivageService().GetCQRep(ArchiveType.Deplacement);

    private static string[] LastLogLine() =>
        File.ReadAllLines(Directory.GetFiles(LogDir, "*_" + DateTime.Now.ToString("dd-MM-yyyy") + ".csv").Single()).Last().Split(';');

    [Fact]
    public void LaserOriginShiftsMovesReadingsAndLogOnInvertedAndSwappedAxes()
    {
        try
        {
            service.ResetLaserOrigin();
            // "CT" is what GetLaserOrigin gives when no origin is set, as the sentinel test checks
            // again.
            Assert.Equal("CT", service.GetLaserOrigin(system));
            service.Deplacement(new Position(20, -15, 30), null);
            // Setting the origin at the current point makes every reading relative to it, so the
            // readings become 0, 0, 0.
            service.SetLaserOrigin(system);
            AssertAt(0, 0, 0);
            // The origin comes back as slash-separated components, compared after rounding.
            Assert.Equal(new[] { 20.0, -15, 30 }.Select(v => Math.Round(v)),
                service.GetLaserOrigin(system).Split('/').Select(s => Math.Round(double.Parse(s))));

            InFrame("xYz", () =>
            {
                // Lowercase x and z invert those axes, so the origin (20, -15, 30) reads (-20,
                // -15, -30) in xYz.
                Assert.Equal(new[] { -20.0, -15, -30 }.Select(v => Math.Round(v)),
                    service.GetLaserOrigin(system).Split('/').Select(s => Math.Round(double.Parse(s))));
                service.Deplacement(new Position("xYz", 10, 10, 10), null);
                AssertAt(10, 10, 10);
                var line = LastLogLine();
                // Log columns 2 to 4 hold the requested coordinates, and columns 8 to 10 hold the
                // origin, both in the requested frame.
                Assert.Equal(new[] { 10.0, 10, 10, -20, -15, -30 }, new[] { 2, 3, 4, 8, 9, 10 }.Select(i => Math.Round(double.Parse(line[i]))));
            });
            // The move left the relative IEC point at (-10, 10, -10), so in YxZ it reads Y = 10,
            // -X = 10, Z = -10.
            InFrame("YxZ", () => AssertAt(10, 10, -10));
            service.ResetLaserOrigin();
            // After the reset, readings are absolute: (-10 + 20, 10 - 15, -10 + 30) = (10, -5,
            // 20).
            AssertAt(10, -5, 20);
        }
        finally
        {
            service.ResetLaserOrigin();
            service.Deplacement(new Position(0, 0, 0), null);
        }
    }

    [Fact]
    public void AnAxisWhoseHeadsDisagreeOrAreOfflineReadsTheSentinelAndGivesNoOrigin()
    {
        var head = system.TetesX[1];
        try
        {
            service.Deplacement(new Position(20, -15, 30), null);
            service.SetLaserOrigin(system);
            // Moving one X head alone to 25 while the others stay at 20 makes the axis heads
            // disagree, and after RunControl the axis reads AxisNotOnLine.
            head.SetTranslationAxisTarget(new Position(25, 0, 0));
            system.RunControl();
            Assert.Equal(service.AxisNotOnLine, service.getCurrentPosition(AxeEnum.X));

            // An offline head also reads the sentinel, here per head and in another frame.
            head.StatutTete = StatutTeteEnum.Offline;
            InFrame("xYz", () => Assert.Equal(service.AxisNotOnLine, service.getCurrentPosition(head)));
            // With an axis not on line, SetLaserOrigin throws and leaves the origin unset.
            Assert.Throws<DeplacementException>(() => service.SetLaserOrigin(system));
            Assert.Equal("CT", service.GetLaserOrigin(system));
        }
        finally
        {
            // Back online first, so the reset and return move in this block can use the head.
            head.StatutTete = StatutTeteEnum.Online;
            service.ResetLaserOrigin();
            service.Deplacement(new Position(0, 0, 0), null);
        }
    }

    [Fact]
    public void LimitsFitEveryHeadOfTheAxisMirrorOnInvertedAxesAndAMoveBeyondThemIsRefused()
    {
        foreach (AxeEnum axe in new[] { AxeEnum.X, AxeEnum.Y, AxeEnum.Z })
        {
            double min = service.getMinPosition(axe), max = service.getMaxPosition(axe);
            var heads = service.GetTetes(system, "XYZ", axe);
            // The axis range is the tightest one that fits every head: the highest minimum and the
            // lowest maximum.
            double low = heads.Max(h => h.LaserIECPosMin), high = heads.Min(h => h.LaserIECPosMax);
            Assert.InRange(min, low, low + 1.2);
            Assert.InRange(max, high - 1.2, high);
            InFrame("xyZ", () =>
            {
                // In xyZ, X and Y are inverted, so their limits swap and change sign; Z is
                // unchanged.
                Assert.Equal(axe == AxeEnum.Z ? min : -max, service.getMinPosition(axe));
                Assert.Equal(axe == AxeEnum.Z ? max : -min, service.getMaxPosition(axe));
            });
        }

        try
        {
            service.Deplacement(new Position("YXZ", 12, -7, 3), null);
            // In YXZ the components (12, -7, 3) mean Y = 12 and X = -7, so the IEC reading is (-7,
            // 12, 3).
            AssertAt(-7, 12, 3);
            InFrame("YXZ", () => AssertAt(12, -7, 3));

            var zTooFar = service.getMaxPosition(AxeEnum.Z) + 50;
            var error = Assert.Throws<DeplacementException>(() => service.Deplacement(new Position(0, 0, zTooFar), null));
            Assert.Equal(Messages.Exception_PosHorsLimite, error.Message);
            // The refused move leaves the head at the origin but is still logged, with the
            // requested Z in column 4 in the configured format.
            AssertAt(0, 0, 0);
            Assert.Equal(zTooFar.ToString(GlobalConfiguration.Instance.CoordinatesFormat), LastLogLine()[4]);
        }
        finally
        {
            service.Deplacement(new Position(0, 0, 0), null);
        }
    }

    [Fact]
    public void EachMoveAddsItsLineToTheDaysLogAndTheMovementReportIsThePdfBesideIt()
    {
        service.Deplacement(new Position(11, -22, 33), null);
        var line = LastLogLine();
        // Eleven columns: an empty first one, the requested point in the configured format in 2 to
        // 4, the reached point in 5 to 7, and the origin in 8 to 10, which is zero with no origin
        // set.
        Assert.Equal(11, line.Length);
        Assert.Equal("", line[0]);
        Assert.Equal(new[] { 11.0, -22, 33 }.Select(v => v.ToString(GlobalConfiguration.Instance.CoordinatesFormat)), line.Skip(2).Take(3));
        Assert.Equal(new[] { 11.0, -22, 33 }, line.Skip(5).Take(3).Select(s => Math.Round(double.Parse(s))));
        Assert.All(line.Skip(8), s => Assert.Equal(0, double.Parse(s)));

        var pdf = qa.GenererRapportHistoriqueDeplacement(system);
        Assert.Equal(Path.Combine("ISO-Control", "Positionings", DateTime.Now.Year.ToString()), LogDir);
        Assert.Equal(LogDir, Path.GetDirectoryName(pdf));
        Assert.EndsWith(".pdf", pdf);
        var reader = new PdfReader(pdf);
        // The raw page content is read as ASCII, where PDF text operands appear in parentheses, so
        // log columns 1 and 3 must be in the report.
        var text = System.Text.Encoding.ASCII.GetString(reader.GetPageContent(1));
        Assert.Contains("(" + line[1] + ")", text);
        Assert.Contains("(" + line[3] + ")", text);
        service.Deplacement(new Position(0, 0, 0), null);
    }
}
