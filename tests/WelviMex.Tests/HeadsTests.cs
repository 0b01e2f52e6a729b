/*
 * Exercises heads of the started system: how parameter 71 masks the colours LaserActif may light,
 * how Monitor reacts to each head status, and two XMoveToSafe moves that must end rather than
 * loop. The move callbacks throw TimeoutException after 30 passes, so a move that never settles
 * fails the test instead of hanging.
 */
using System.Reflection;
using WelviMex.Hardware;

namespace WelviMex.Tests;

[Collection("started system")]
public class HeadsTests
{
    [Fact]
    public void LaserActifLightsOnlyTheUsableDiodeAndKeepsModulation()
    {
        var head = HitSystem.Instance.TetesMap[2];
        var before = head.LaserActif;
        try
        {
            // At 1, only red is usable: asking for green lights red, zero stays zero, and
            // modulation survives the mask.
            head.Configure(71, "1");
            head.LaserActif = CouleurLaser.VERT;
            Assert.Equal(CouleurLaser.ROUGE, head.LaserActif);
            head.LaserActif = 0;
            Assert.Equal(0, head.LaserActif);
            head.LaserActif = CouleurLaser.VERT | CouleurLaser.ROUGE | CouleurLaser.MODULATION;
            Assert.Equal(CouleurLaser.ROUGE | CouleurLaser.MODULATION, head.LaserActif);

            // At 2, only green is usable; at 0, both pass unchanged.
            head.Configure(71, "2");
            head.LaserActif = CouleurLaser.ROUGE;
            Assert.Equal(CouleurLaser.VERT, head.LaserActif);

            head.Configure(71, "0");
            head.LaserActif = CouleurLaser.VERT | CouleurLaser.ROUGE;
            Assert.Equal(CouleurLaser.VERT | CouleurLaser.ROUGE, head.LaserActif);
        }
        finally
        {
            head.Configure(71, "0");
            head.LaserActif = before;
        }
    }

    [Fact]
    public void MonitorKeepsAHomedHeadWhereItIsAndOnlyReinitialisesADriverNotReady()
    {
        var head = HitSystem.Instance.TetesMap[3];
        // Moves to mid-travel so that a reinitialisation, which brings the head back near its
        // calibrated X, would show in the position.
        head.XMoveToSafe(head.XStepsMax / 2);
        var stepper = head.Translation;
        var position = head.XFromEncoderRounded;

        head.Monitor();
        Assert.Equal(StatutTeteEnum.Online, head.StatutTete);
        // Offline returns to Online with the same stepper and position, so only the status is
        // restored.
        head.StatutTete = StatutTeteEnum.Offline;
        head.Monitor();
        Assert.Equal(StatutTeteEnum.Online, head.StatutTete);
        Assert.Same(stepper, head.Translation);
        Assert.Equal(position, head.XFromEncoderRounded);

        // InError is left as it is.
        head.StatutTete = StatutTeteEnum.InError;
        head.Monitor();
        Assert.Equal(StatutTeteEnum.InError, head.StatutTete);

        // Recovering with the driver not ready is the case that rebuilds the stepper and brings
        // the head to within 7 units of its calibrated X.
        head.StatutTete = StatutTeteEnum.Recovering;
        head.DriverReady = false;
        head.Monitor();
        Assert.Equal(StatutTeteEnum.Online, head.StatutTete);
        Assert.True(head.DriverReady);
        Assert.NotSame(stepper, head.Translation);
        var calibration = head.GetCalibrationCourante().X;
        Assert.InRange(head.XFromEncoderRounded, calibration - 7, calibration + 7);
    }

    [Fact]
    public void AMoveToWhereTheRailStandsEndsAfterAClosedLoopTimeout()
    {
        var head = HitSystem.Instance.TetesMap[3];
        // The state that a rail stuck for 45 s leaves behind.
        var state = head.GetType().GetField("State", BindingFlags.Instance | BindingFlags.NonPublic)!;
        state.SetValue(head, Enum.Parse(state.FieldType, "Faulty"));
        var passes = 0;
        // A move to the position the rail already reads must end after exactly one pass of the
        // callback.
        head.XMoveToSafe(head.XFromEncoderRounded, () => ++passes > 30 ? throw new TimeoutException() : false);
        Assert.Equal(1, passes);
    }

    [Fact]
    public void AnX950HeadSettlesFromAReadingWhoseSnappedErrorOvershootsTheWindow()
    {
        var head = HitSystem.Instance.TetesMap[1];
        // Reads -11458 here, which the 5-unit snap makes -11460: a correction of the snapped +5
        // went to -11452.5 and back for good.
        head.Translation.GoTo(30713);
        var passes = 0;
        // The target is 3 above the reading; the move must still end exactly on it within 30
        // passes.
        head.XMoveToSafe(-11455, () => ++passes > 30 ? throw new TimeoutException() : false);
        Assert.Equal(-11455, head.XFromEncoderRounded);
    }
}
