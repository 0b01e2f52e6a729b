/*
 * Per-axis phantom calibration settings for one head, identified by rail and tilt addresses, which
 * it combines with the shared common settings to build a CYAlignConfig.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using MidaTra.AldetiaRewrite;

namespace WelviMex
{
    [Serializable]
    public class PhantomConfig
    {
        public int Channel1 { get; set; }
        public int Channel2 { get; set; }
        public double LaserYaw { get; set; }
        public double Focus { get; set; }
        public double CellDeport { get; set; }
        public double CellsDist { get; set; }
        public byte RailAddr { get; set; }
        public byte TiltAddr { get; set; }

        /// <summary>
        /// Must be set before GenerateCyAlignConfig is called, because that method dereferences it.
        /// </summary>
        [XmlIgnore]
        public PhantomCommonConfig CommonConfig { get; set; }

        public CYAlignConfig GenerateCyAlignConfig()
        {
            CYAlignConfig config = new CYAlignConfig();
            config.Channel1 = this.Channel1;
            config.Channel2 = this.Channel2;
            // Channels are 1-based indexes into CellOrientation, so channel 3 reads entry 2. A
            // reversed cell gives -1 and a normal one 0, while an out-of-range channel leaves the
            // field at its default.
            if ((config.Channel1 >= 1) && (config.Channel1 <= CommonConfig.CellOrientation.Count))
                config.ReversedSensor1 = CommonConfig.CellOrientation[config.Channel1 - 1] ? (short)-1 : (short)0;
            if ((config.Channel2 >= 1) && (config.Channel2 <= CommonConfig.CellOrientation.Count))
                config.ReversedSensor2 = CommonConfig.CellOrientation[config.Channel2 - 1] ? (short)-1 : (short)0;
            config.FilterStrength = CommonConfig.FilterStrength;
            config.NbScanPoints = CommonConfig.NbScanPoints;
            config.TargetRadius = CommonConfig.TargetRadius;
            return config;
        }

        // gestion de l'egalite
        /// <summary>
        /// test egalite basée uniquement sur les canaux et adresses, sinon on ne peut pas changer LaserYaw, Focus ou autre
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            var temp = obj as PhantomConfig;
            return ((temp != null) && (Channel1 == temp.Channel1) && (Channel1 == temp.Channel1) && (Channel2 == temp.Channel2)
                && (RailAddr == temp.RailAddr) && (TiltAddr == temp.TiltAddr));
        }
        /// <summary>
        /// A constant hash stays consistent with Equals whatever fields change; all instances share
        /// one bucket.
        /// </summary>
        public override int GetHashCode() { return 1231; }
    }
}
