/*
 * Reads the application's AppSettings once into a lazily created singleton. Absent or unparsable
 * values fall back to defaults, and the coordinate display format is built from them. Any
 * exception while reading is logged and shown in a message, and then the process ends, so Instance
 * never returns a half-built object.
 */
using System;
using System.Configuration;
using System.Windows.Forms;
using ZalvariaUtil;
using log4net;

namespace WelviMex
{
    public class GlobalConfiguration
    {
        private static GlobalConfiguration instance;

        private static readonly ILog log = LogManager.GetLogger(typeof(GlobalConfiguration));

        private readonly bool _AllowStaticForClinical;

        private readonly int coordinatesDecimals;

        /// <summary>
        /// Defaults are set before the try so that keys read with TryParse keep them when the key
        /// is absent or malformed.
        /// </summary>
        private GlobalConfiguration()
        {
            coordinatesDecimals = 1;
            UseAtbLibFake = false;
            Culture = "en";
            SmartProxy = false;
            ConfirmExit = true;
            _AllowStaticForClinical = false;
            try
            {
                // A missing or non-numeric value keeps one decimal.
                if (int.TryParse(ConfigurationManager.AppSettings["coordinatesDisplayedDecimals"], out var decimals))
                {
                    coordinatesDecimals = decimals;
                }
                // This must follow the decimals parse, because the format is built from
                // coordinatesDecimals.
                CoordinatesFormat = GenerateCoordinateFormat();
                Culture = ConfigurationManager.AppSettings["defaultCulture"];
                if (Culture == null)
                {
                    log.Warn("defaultCulture not set in LaserSettings.config, defaulting to en");
                    Culture = "en";
                }
                ImageAccueil = ConfigurationManager.AppSettings["imageAccueil"];
                HitVersion = ConfigurationManager.AppSettings["hitVersion"];
                PortCom = ConfigurationManager.AppSettings["portCom"];
                IsoDistance = ConfigurationManager.AppSettings["isoDistance"];
                string s = ConfigurationManager.AppSettings["orderAxisCalibPoly"];
                // An absent key gives 5. A non-numeric value makes Convert.ToInt32 throw, which
                // reaches the catch and ends the process.
                OrderAxisCalibPoly = s == null ? 5 : Convert.ToInt32(s);
                // TryParse writes false on failure, so any value that is not a boolean string
                // disables the option.
                bool.TryParse(ConfigurationManager.AppSettings["AllowStaticPhantomForClinical"],
                    out _AllowStaticForClinical);
                var tempConf = ConfirmExit;
                // The default of true is kept unless the value parses.
                if (bool.TryParse(ConfigurationManager.AppSettings["confirmExit"], out tempConf))
                {
                    ConfirmExit = tempConf;
                }
                // This is true only when the key parses as true.
                UseAtbLibFake = bool.TryParse(ConfigurationManager.AppSettings["useAtbLibFake"], out var useAtbLibFake) && useAtbLibFake;
            }
            catch (Exception ex)
            {
                log.Fatal(ex);
                MessageBox.Show(
                    "An error occured while parsing the file LasersSettings.config. The application cannot proceed and will close.",
                    "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                    MessageBoxOptions.ServiceNotification);
                log.Fatal("Exiting CLAS-CC V" + Tools.GetApplicationVersionStr());
                // The process exits with code 1, so the constructor never returns on this path.
                Environment.Exit(1);
            }
        }

        /// <summary>
        /// The object is created on first access; later calls return the same object with its
        /// read-only settings.
        /// </summary>
        public static GlobalConfiguration Instance => instance ?? (instance = new GlobalConfiguration());

        public string Site { get; set; }

        public string Culture { get; }

        public string ImageAccueil { get; }

        public string HitVersion { get; set; }

        public int CoordinatesDecimals => coordinatesDecimals;

        public string CoordinatesFormat { get; }

        public short RailVelocity = 200;

        public string PortCom { get; }
        public bool UseAtbLibFake { get; set; }
        public string IsoDistance { get; set; }
        public int OrderAxisCalibPoly { get; }

        public string PhantomFileName { get; set; }

        public bool SmartProxy { get; internal set; }

        public bool ConfirmExit { get; internal set; }
        public bool AllowStaticPhantomForClinical => _AllowStaticForClinical;

        /// <summary>
        /// Pads "0." to decimals + 2 characters: 1 gives "0.0", 3 gives "0.000", and 0 leaves "0.".
        /// </summary>
        private string GenerateCoordinateFormat()
        {
            return "0.".PadRight(coordinatesDecimals + 2, '0');
        }
    }
}
