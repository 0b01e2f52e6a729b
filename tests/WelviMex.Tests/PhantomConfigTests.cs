/*
 * Checks the phantom configuration service and PhantomCommonConfig. Saving Phantom.xml must leave
 * a backup, and loading must build a new configuration object holding every saved value, with the
 * cell settings carried into the alignment config. EnsureHeadConfiguration must reshape a list
 * into one entry per tilt axis for each auto-calibrable head, with Phi entries first. The first
 * test restores the original file text, deletes the backups and reloads, so the shared service is
 * left as before.
 */
using WelviMex.Hardware;
using WelviMex.Services;

namespace WelviMex.Tests;

[Collection("started system")]
public class PhantomConfigTests
{
    [Fact]
    public void SavedPhantomFileLoadsBackEveryValueAndRelinksTheCells()
    {
        var service = ServiceFactory.Instance.GetConfigurationService();
        var saved = File.ReadAllText("Config/Phantom.xml");
        try
        {
            var common = service.PhantomCommonConfig;
            // The first configuration of rail 2, since GetHeadConfiguration is keyed by rail
            // address.
            var conf = common.GetHeadConfiguration(2)[0];
            common.FilterStrength = 6;
            common.TargetRadius = 9;
            // Channel numbers start at 1, so a channel's orientation flag sits at index Channel1 -
            // 1.
            common.CellOrientation[conf.Channel1 - 1] = true;
            (conf.Focus, conf.LaserYaw, conf.CellDeport, conf.CellsDist) = (1500.5, 1.25, 3.5, 210.5);
            service.SauvegardeConfigurationFantome();
            Assert.NotEmpty(Directory.GetFiles("Config", "Phantom.xml.*.bak"));

            service.ChargementConfigurationFantome();
            var back = service.PhantomCommonConfig;
            // Loading replaces the object instead of updating it, so `common` still holds the
            // saved values compared below.
            Assert.NotSame(common, back);
            var conf2 = back.GetHeadConfiguration(2)[0];
            Assert.Equal((6, 9), (back.FilterStrength, back.TargetRadius));
            Assert.Equal((1500.5, 1.25, 3.5, 210.5), (conf2.Focus, conf2.LaserYaw, conf2.CellDeport, conf2.CellsDist));
            Assert.Equal(common.ConfigurationList, back.ConfigurationList);
            var cy = conf2.GenerateCyAlignConfig();
            // The flipped orientation of channel 1 shows as -1 in ReversedSensor1, and the filter
            // strength comes from the common configuration.
            Assert.Equal((short)-1, cy.ReversedSensor1);
            Assert.Equal(6, cy.FilterStrength);
        }
        finally
        {
            File.WriteAllText("Config/Phantom.xml", saved);
            foreach (var bak in Directory.GetFiles("Config", "Phantom.xml.*.bak"))
                File.Delete(bak);
            service.ChargementConfigurationFantome();
        }
    }

    [Fact]
    public void EnsureHeadConfigurationGivesEachAutoHeadOneConfigPerTiltAxisPhiFirst()
    {
        var heads = HitSystem.Instance.TetesMap.Values;
        var h2 = HitSystem.Instance.TetesMap[2];
        var h5 = HitSystem.Instance.TetesMap[5];
        var common = new PhantomCommonConfig();
        // TiltAddr 99 matches no tilt axis of head 2 and must be dropped. The entry on head 2's
        // Teta keeps Channel1 3 but comes after a new Phi entry. Head 5's Phi entry stays first.
        common.ConfigurationList.Add(new PhantomConfig { RailAddr = 2, TiltAddr = 99, Channel1 = 1 });
        common.ConfigurationList.Add(new PhantomConfig { RailAddr = 2, TiltAddr = (byte)h2.TetaAdr, Channel1 = 3 });
        common.ConfigurationList.Add(new PhantomConfig { RailAddr = 5, TiltAddr = (byte)h5.PhiAdr, Channel1 = 7 });

        common.EnsureHeadConfiguration(heads);

        foreach (var head in heads.Where(h => h.IsCalibrableAuto))
        {
            var confs = common.GetHeadConfiguration(head.RailAdr);
            Assert.Equal(new[] { head.PhiAdr, head.TetaAdr }, confs.Select(c => (int)c.TiltAddr));
        }
        Assert.Equal(3, common.GetHeadConfiguration(2)[1].Channel1);
        Assert.Equal(7, common.GetHeadConfiguration(5)[0].Channel1);
        Assert.DoesNotContain(common.ConfigurationList, c => c.TiltAddr == 99);
        var autoCount = heads.Count(h => h.IsCalibrableAuto);
        // The first autoCount entries are all Phi entries, so every Phi configuration comes before
        // any Teta one.
        Assert.All(common.ConfigurationList.Take(autoCount), c => Assert.Equal(c.TiltAddr, (byte)HitSystem.Instance.TetesMap[c.RailAddr].PhiAdr));
    }
}
