/*
 * Checks the calibration file that the calibration service writes and reads, using the real Config
 * file of a started system. OnCopies saves the file text and head 2's red and green calibrations
 * and turns off user interaction before running the test. Its finally block restores the file,
 * deletes the backups that saving created, puts the calibrations back and reloads, so later tests
 * start from the saved state.
 */
using WelviMex.Hardware;
using WelviMex.Services;

namespace WelviMex.Tests;

[Collection("started system")]
public class CalibrationFileTests
{
    private const string CalibrationFile = "Config/LASERSCalibration.cfg";

    private static void OnCopies(Action<ICalibrationService, ILaserHead> test)
    {
        var service = ServiceFactory.Instance.GetCalibrationService();
        var head = HitSystem.Instance.TetesMap[2];
        var saved = File.ReadAllText(CalibrationFile);
        var (red, green) = (head.RedCalibration, head.GreenCalibration);
        service.disableUserInteraction = true;
        try
        {
            test(service, head);
        }
        finally
        {
            service.disableUserInteraction = false;
            File.WriteAllText(CalibrationFile, saved);
            // Backups carry a suffix, so they are found by pattern.
            foreach (var bak in Directory.GetFiles("Config", "LASERSCalibration.cfg.*.bak"))
                File.Delete(bak);
            (head.RedCalibration, head.GreenCalibration) = (red, green);
            service.ChargementCalibration();
        }
    }

    [Fact]
    public void SavedFileHoldsSixTaggedLinesPerHeadAndLoadsBack()
    {
        OnCopies((service, head) =>
        {
            // The expected lines show calibration index 4 written as rx/rtilt/rrot and index 2 as
            // vx/vtilt/vrot.
            head.SetCalibration(4, new Calibration(-158, 47, 15));
            head.SetCalibration(2, new Calibration(-190, 10, -22));
            Assert.True(service.EnregistreCalibration(HitSystem.Instance.TetesMap.Values));
            var lines = File.ReadAllLines(CalibrationFile);
            // Six lines per head: x, tilt and rot for each of the two colours.
            Assert.Equal(6 * HitSystem.Instance.TetesMap.Count, lines.Length);
            Assert.Equal(new[] { "2;rx;-158", "2;rtilt;47", "2;rrot;15", "2;vx;-190", "2;vtilt;10", "2;vrot;-22" },
                lines.Where(l => l.StartsWith("2;")));
            Assert.NotEmpty(Directory.GetFiles("Config", "LASERSCalibration.cfg.*.bak"));

            // Cleared first, so the equality after reloading proves the value came from the file.
            head.SetCalibration(4, new Calibration());
            service.ChargementCalibration();
            Assert.True(service.CalibrationFileFound);
            Assert.Equal(new Calibration(-158, 47, 15), head.GetCalibration(4));
        });
    }

    [Theory]
    [InlineData("2;rx")]
    [InlineData("2;rx;1.5")]
    [InlineData("2;zz;1")]
    [InlineData("4;rx;1")]
    public void ALineOfTheWrongShapeRejectsTheFile(string bad)
    {
        OnCopies((service, head) =>
        {
            // A valid rx line with 999 follows the bad one. Because the whole file must be
            // rejected, 999 must not reach the head even though its own line parses.
            File.WriteAllText(CalibrationFile, File.ReadAllText(CalibrationFile).TrimEnd() + "\n" + bad + "\n2;rx;999\n");
            service.ChargementCalibration();
            Assert.False(service.CalibrationFileFound);
            Assert.NotEqual(999, head.RedCalibration.X);
        });
    }
}
