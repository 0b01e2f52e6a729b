/*
 * After the shared start, checks that the shipped configuration gives heads 1, 2, 3 and 5, all
 * online, with rails 2, 3 and 5 auto-calibrable. It also checks that there is one TPS source named
 * Plans and six phantom cells with both channels set, and that a move reads back at its target
 * within 0.2 mm.
 */
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Services;

namespace WelviMex.Tests;

[Collection("started system")]
public class StartTests
{
    private static void AssertAt(IDeplacementService service, double x, double y, double z)
    {
        Assert.InRange(service.getCurrentPosition(AxeEnum.X), x - 0.2, x + 0.2);
        Assert.InRange(service.getCurrentPosition(AxeEnum.Y), y - 0.2, y + 0.2);
        Assert.InRange(service.getCurrentPosition(AxeEnum.Z), z - 0.2, z + 0.2);
    }

    [Fact]
    public void ShippedConfigStartsEveryHeadOnlineAndMovesThem()
    {
        var system = HitSystem.Instance;
        Assert.Equal(new[] { 1, 2, 3, 5 }, system.TetesMap.Keys.OrderBy(k => k));
        Assert.All(system.TetesMap.Values, h => Assert.Equal(StatutTeteEnum.Online, h.StatutTete));
        Assert.Equal(new[] { 2, 3, 5 }, system.TetesCalibrableAuto.Select(h => h.RailAdr).OrderBy(a => a));
        Assert.Equal("Plans", Assert.Single(system.TpsSources).Name);
        var cells = ServiceFactory.Instance.GetConfigurationService().PhantomCommonConfig.ConfigurationList;
        // A cell counts only when both of its channel numbers are positive.
        Assert.Equal(6, cells.Count(c => c.Channel1 > 0 && c.Channel2 > 0));

        var service = ServiceFactory.Instance.GetDeplacementService();
        // Starts at zero because the other tests in the collection return there.
        AssertAt(service, 0, 0, 0);
        service.Deplacement(new Position(42.5, -30, 18));
        AssertAt(service, 42.5, -30, 18);
    }
}
