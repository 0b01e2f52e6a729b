/*
 * Keeps the settings shared by all phantom calibrations and the list of per-axis PhantomConfig
 * entries, each holding a CommonConfig back-reference to this object. EnsureHeadConfiguration
 * brings the list in line with the heads passed in, giving each auto-calibrable head one entry per
 * tilt axis, then reorders it so every phi entry comes before every teta entry. OnDeserialization
 * restores the back-references after loading.
 */
using WelviMex.Hardware;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using MidaTra.AldetiaRewrite;

namespace WelviMex
{
    [Serializable]
    [XmlInclude(typeof(PhantomConfig))]
    public class PhantomCommonConfig : IDeserializationCallback
    {
        /// <summary>
        /// One flag per cell channel, read by PhantomConfig at index channel minus one to mark a
        /// reversed sensor.
        /// </summary>
        public List<bool> CellOrientation { get; set; } = new List<bool>();
        public List<PhantomConfig> ConfigurationList { get; private set; } = new List<PhantomConfig>();

        public int FilterStrength { get; set; } = 4;

        public int NbScanPoints { get; set; } = 25;

        public double AngleTolerance { get; set; } = 0.012;

        public int TargetRadius { get; set; } = 15;

        /// <summary>
        /// Returns a new list of the matching entries, so the caller can change ConfigurationList
        /// while looping over it.
        /// </summary>
        public IList<PhantomConfig> GetHeadConfiguration(int adr)
        {
            return ConfigurationList.Where(x => x.RailAddr == adr).ToList();
        }

        /// <summary>
        /// Ensure each auto-calibrable head has one configuration per tilt axis
        /// </summary>
        /// <param name="tetes"></param>
        public void EnsureHeadConfiguration(ICollection<ILaserHead> tetes)
        {
            foreach (var tete in tetes)
            {
                if (tete.IsCalibrableAuto)
                {
                    // remove head configs whose tilt address is not one of the head's
                    var headConfig = GetHeadConfiguration(tete.RailAdr);
                    var configToBeRemove = new List<PhantomConfig>();
                    foreach (var config in headConfig)
                    {
                        // An entry is kept only if its tilt address is the head's teta or phi
                        // address.
                        if ((config.TiltAddr != (byte)tete.TetaAdr) && (config.TiltAddr != (byte)tete.PhiAdr))
                        {
                            configToBeRemove.Add(config);
                        }
                    }
                    foreach (var itemToRemove in configToBeRemove)
                    {
                        ConfigurationList.Remove(itemToRemove);
                    }

                    headConfig = GetHeadConfiguration(tete.RailAdr);
                    if (headConfig.Count == 0)
                    {
                        // No entry left: phi and teta entries are created, in that order.
                        var conf1 = new PhantomConfig();
                        conf1.CommonConfig = this;
                        conf1.RailAddr = (byte)tete.RailAdr;
                        conf1.TiltAddr = (byte)tete.PhiAdr;
                        var conf2 = new PhantomConfig();
                        conf2.CommonConfig = this;
                        conf2.RailAddr = (byte)tete.RailAdr;
                        conf2.TiltAddr = (byte)tete.TetaAdr;
                        ConfigurationList.Add(conf1);
                        ConfigurationList.Add(conf2);
                    }
                    else if (headConfig.Count == 1)
                    {
                        var conf2 = new PhantomConfig();
                        conf2.CommonConfig = this;
                        conf2.RailAddr = (byte)tete.RailAdr;
                        // One entry left: the missing axis is added, phi if the existing entry is
                        // teta, otherwise teta. With two or more entries nothing is added.
                        if (headConfig[0].TiltAddr == tete.TetaAdr)
                        {
                            conf2.TiltAddr = (byte)tete.PhiAdr;
                        }
                        else
                        {
                            conf2.TiltAddr = (byte)tete.TetaAdr;
                        }
                        ConfigurationList.Add(conf2);
                    }
                }
            }

            // sort head config : phi then teta for each rail adr head
            var phiConfigs = new List<PhantomConfig>();
            var tetaConfigs = new List<PhantomConfig>();
            // Every head in tetes is scanned here, auto-calibrable or not; entries whose rail
            // address matches no head are not collected, so the rebuild below drops them.
            foreach (var tete in tetes)
            {
                var headConfig = GetHeadConfiguration(tete.RailAdr);
                foreach (var config in headConfig)
                {
                    if (config.TiltAddr == tete.TetaAdr)
                    {
                        tetaConfigs.Add(config);
                    }
                    else
                    {
                        phiConfigs.Add(config);
                    }
                }
            }
            // The list is replaced rather than changed in place, so references to the old list
            // keep its previous contents.
            ConfigurationList = phiConfigs.Concat(tetaConfigs).ToList();
        }

        public void OnDeserialization(object sender)
        {
            // CommonConfig is excluded from XML serialization; this callback links each entry back
            // to this object, which GenerateCyAlignConfig needs.
            foreach (var config in ConfigurationList)
            {
                config.CommonConfig = this;
            }
        }
    }
}
