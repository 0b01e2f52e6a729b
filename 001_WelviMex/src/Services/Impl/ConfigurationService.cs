/*
 * Loads the startup configuration in two stages. First a semicolon-separated parameter file fills
 * the shared HitSystem.Instance with laser heads, TPS sources and a coordinate system, and sets
 * values on GlobalConfiguration. Then an XML phantom file is deserialized into
 * PhantomCommonConfig. The constructor fixes this order because the choice of phantom file depends
 * on a name the parameter file may set and on which heads it created. Loading, reloading and
 * saving the phantom file share _phantomName and _phantomFullPath, so they act on whichever file
 * was loaded last. A bad parameter file ends the process, while a bad phantom file only shows a
 * warning.
 */
using log4net;
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using WelviMex.TPS;
using ZalvariaUtil;
using MathNet.Numerics;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

namespace WelviMex.Services.Impl
{
    internal class ConfigurationService : IConfigurationService
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(ConfigurationService));

        /// <summary>
        /// Legacy coordinate system names, accepted by system parameters 11 and 20 when the value
        /// is not already a valid coordinate string.
        /// </summary>
        enum ReferentielEnum {
            DICOM,
            DICOMInv,
            IEC61217,
            IEC61217Inv,
            Lap,
            Custom
        }

        /// <summary>
        /// Axis mapping and inversion flags set by system parameters 50 to 55. After the whole file
        /// is read they are folded into a three-letter string that replaces any "custom" coordinate
        /// system. With none of those lines present they stay X, Y, Z uninverted, giving "XYZ".
        /// </summary>
        AxeEnum CustomX = AxeEnum.X;
        AxeEnum CustomY = AxeEnum.Y;
        AxeEnum CustomZ = AxeEnum.Z;
        bool CustomXInverse = false;
        bool CustomYInverse = false;
        bool CustomZInverse = false;

        /// <summary>
        /// Starts as an empty instance so its type can be given to XmlSerializer before any file is
        /// read; it is replaced on each successful load.
        /// </summary>
        public PhantomCommonConfig PhantomCommonConfig { get; private set; } = new PhantomCommonConfig();

        private const string PHANTOM_FILE = "Phantom.xml";
        private const string PHANTOMRTH_FILE = "PhantomRTH.xml";
        private readonly IHitSystem _hitSystem;
        private string _phantomName;
        private string _phantomFullPath;
 
        /// <summary>
        /// Each Inv name gives its base string with every letter's case flipped, e.g. DICOM gives
        /// XzY and DICOMInv gives xZy. Names are matched ignoring case, and unknown names make
        /// Enum.Parse throw ArgumentException. A numeric string such as "3" parses as IEC61217Inv,
        /// while a number outside the defined values reaches the final throw.
        /// </summary>
        private string parseLegacyReferentiel(string str){
            switch ((ReferentielEnum)Enum.Parse(typeof(ReferentielEnum), str, ignoreCase: true))
            {
                case ReferentielEnum.DICOM: return "XzY";
                case ReferentielEnum.DICOMInv: return "xZy";
                case ReferentielEnum.IEC61217: return "XYZ";
                case ReferentielEnum.IEC61217Inv: return "xyz";
                case ReferentielEnum.Lap: return "Xzy";
                case ReferentielEnum.Custom: return "custom";
            }
            throw new ArgumentOutOfRangeException(nameof(str));
        }    

        public string ConfigFilePath { get; private set; }
        public string TpsDirectFile { get; private set; }
        /// <summary>
        /// Format version of the parameter file, set by system parameter 0. It starts at 2.1, so
        /// the deprecation checks apply unless a version line with a lower value comes before the
        /// legacy lines.
        /// </summary>
        double _paramVersion = 2.1;

        /// <summary>
        /// A null or empty name reads from the Config folder itself; otherwise it reads from a
        /// subfolder, e.g. "Lab" gives Config\Lab.
        /// </summary>
        public ConfigurationService(string configName) {
            ConfigFilePath = string.IsNullOrEmpty(configName) ? "Config" : Path.Combine("Config", configName);

            _hitSystem = HitSystem.Instance;
            ChargementConfigPrincipale();
           
            // PhantomFileName may have just been set by system parameter 4. Without it, a system
            // with no Y heads and no Z heads gets the RTH phantom file, and any other system gets
            // the standard one.
            if (GlobalConfiguration.Instance.PhantomFileName != null)
            {
                _phantomName = GlobalConfiguration.Instance.PhantomFileName;
            }
            else
            {
                _phantomName = _hitSystem.TetesY.Count == 0 && _hitSystem.TetesZ.Count == 0 ? PHANTOMRTH_FILE : PHANTOM_FILE;
            }
            LoadPhantomConfiguration();
        }

        /// <summary>
        /// If the file is missing or fails to parse, the previous PhantomCommonConfig stays in
        /// place and the user sees a warning box, but processing continues. Only
        /// InvalidOperationException and XmlException are handled as parse errors.
        /// </summary>
        private void LoadPhantomConfiguration() {
            _phantomFullPath = Path.Combine(ConfigFilePath, _phantomName);
            bool _configLoaded = false;
            if (File.Exists(_phantomFullPath))
            {
                try
                {
                    var serializer = new XmlSerializer(PhantomCommonConfig.GetType());
                    using (StreamReader reader = new StreamReader(_phantomFullPath))
                        PhantomCommonConfig = serializer.Deserialize(reader) as PhantomCommonConfig;
                    // This runs before _configLoaded is set, so an exception of either caught type
                    // thrown here is also reported as a parse error.
                    PhantomCommonConfig?.OnDeserialization(this);
                    _configLoaded = true;
                }
                catch (InvalidOperationException e)
                {
                    log.ErrorFormat("Phantom file " + _phantomFullPath + " parsing error, : " + e.Message);
                }
                catch (XmlException e)
                {
                    log.ErrorFormat("Phantom file " + _phantomFullPath + " parsing error, : " + e.Message);
                }
            }
            else
            {
                log.WarnFormat("Phantom file " + _phantomFullPath + " not found");
            }

            if (!_configLoaded)
            {
                MessageBox.Show(string.Format(Messages.PhantomFileCorrupted, _phantomFullPath), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
            }
            // This runs whether or not loading succeeded, passing the heads currently in TetesMap.
            PhantomCommonConfig?.EnsureHeadConfiguration(_hitSystem.TetesMap.Values);
        }

        /// <summary>
        /// The name is kept, so later saves and reloads use this file within ConfigFilePath.
        /// </summary>
        public void LoadPhantomConfiguration(string spfName)
        {
            _phantomName = spfName;
            LoadPhantomConfiguration();
        }

        /// <summary>
        /// 0 selects the standard phantom file and 1 the RTH file. Any other value throws before
        /// _phantomName changes.
        /// </summary>
        public void LoadDefaultPhantomConfiguration(int whichOne)
        {
            switch (whichOne) {
                case 0: _phantomName = PHANTOM_FILE; break;
                case 1: _phantomName = PHANTOMRTH_FILE; break;
                default: throw new InvalidParameterException();
            }
            LoadPhantomConfiguration();
        }

        /// <summary>
        /// Overwrites the file that was last loaded. If the file exists, Tools.BackupFile is called
        /// first; an exception from that call is only logged, so the save still happens. Errors
        /// from the writer or the serializer propagate to the caller.
        /// </summary>
        public void SauvegardeConfigurationFantome()
        {
            if (File.Exists(_phantomFullPath))
            {
                try
                {
                    Tools.BackupFile(ConfigFilePath, _phantomName); 

                }
                catch(Exception e) {
                    log.ErrorFormat("Error during backup of the SmartPhantom file {0} : {1}", _phantomFullPath, e.Message);
                }
            }
            var serializer = new XmlSerializer(PhantomCommonConfig.GetType());
            using (StreamWriter writer = new StreamWriter(_phantomFullPath))
                serializer.Serialize(writer, PhantomCommonConfig);
        }

        /// <summary>
        /// Reloads from the _phantomFullPath computed by the last LoadPhantomConfiguration, without
        /// rebuilding the path from _phantomName.
        /// </summary>
        public void ChargementConfigurationFantome()
        {
            bool _configLoaded = false;
            if (File.Exists(_phantomFullPath))
            {
                try
                {
                    var serializer = new XmlSerializer(PhantomCommonConfig.GetType());
                    using (StreamReader reader = new StreamReader(_phantomFullPath))
                        PhantomCommonConfig = serializer.Deserialize(reader) as PhantomCommonConfig;
                    PhantomCommonConfig?.OnDeserialization(this);
                    _configLoaded = true;
                }
                catch (InvalidOperationException e)
                {
                    log.ErrorFormat("Phantom file {0} parsing error, : {1}", _phantomFullPath, e.Message);
                }
                catch (XmlException e) {
                    log.ErrorFormat("Phantom file {0} parsing error, : {1}", _phantomFullPath, e.Message);
                }
            }
            else
            {
                var message = string.Format("Phantom file {0} not found", _phantomFullPath);
                log.WarnFormat(message);
            }

            if (!_configLoaded)
            {
                MessageBox.Show(string.Format(Messages.PhantomFileCorrupted, _phantomFullPath), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
            }
            PhantomCommonConfig.EnsureHeadConfiguration(_hitSystem.TetesMap.Values);
        }
        
        /// <summary>
        /// Heads and TPS sources are cleared first, so the lists hold only what this file defines.
        /// </summary>
        private void ChargementConfigPrincipale()
        {
            _hitSystem.TetesMap.Clear();
            _hitSystem.TpsSources.Clear();

            // The file name uses HitVersion as it stands before parsing, e.g. HitVersion "3" gives
            // LASERSConfig3.cfg. System parameter 1 in the file can change HitVersion, but this
            // name is already fixed.
            var fileName = Path.Combine(ConfigFilePath, "LASERSConfig" + GlobalConfiguration.Instance.HitVersion + ".cfg");

            try
            {
                IList<string[]> configLines = new List<string[]>();
                using (StreamReader reader = new StreamReader(fileName))
                {
                    string readLine;
                    while ((readLine = reader.ReadLine()) != null)
                    {
                        // Lines are split on semicolons with no quoting. A line is kept only when
                        // its first field, trimmed, is non-empty and does not start with #, which
                        // drops blank and comment lines. Field counts are checked later.
                        string[] fields = readLine.Split(';');
                        if (fields.Length == 0)
                            continue;
                        string first = fields[0].Trim();
                        if (first.Length > 0 && first[0] != '#')
                            configLines.Add(fields);
                    }
                }
                if (configLines.Count > 0)
                {
                    // Lines are applied in file order, and the order matters. The version line
                    // gates the deprecation checks, and a head's type line must come before its
                    // parameters.
                    foreach (var item in configLines)
                    {
                        Configuration_valeurs_config(item);
                    }

                    // Builds one letter per target axis, lowercase when that axis is inverted.
                    // Example: CustomX = Z, CustomY = X with CustomYInverse true and CustomZ = Y
                    // gives "Zxy".
                    string CustomCoordSys = "";
                    switch (CustomX) {
                        case AxeEnum.X: CustomCoordSys += CustomXInverse ? "x": "X"; break; 
                        case AxeEnum.Y: CustomCoordSys += CustomXInverse ? "y": "Y"; break; 
                        case AxeEnum.Z: CustomCoordSys += CustomXInverse ? "z": "Z"; break; 
                    }
                    switch (CustomY) {
                        case AxeEnum.X: CustomCoordSys += CustomYInverse ? "x": "X"; break; 
                        case AxeEnum.Y: CustomCoordSys += CustomYInverse ? "y": "Y"; break; 
                        case AxeEnum.Z: CustomCoordSys += CustomYInverse ? "z": "Z"; break; 
                    }
                    switch (CustomZ) {
                        case AxeEnum.X: CustomCoordSys += CustomZInverse ? "x": "X"; break; 
                        case AxeEnum.Y: CustomCoordSys += CustomZInverse ? "y": "Y"; break; 
                        case AxeEnum.Z: CustomCoordSys += CustomZInverse ? "z": "Z"; break; 
                    }

                    if (_hitSystem.CoordinateSystem == "custom"){ // coordinate system specified by legacy param
                        _hitSystem.CoordinateSystem = CustomCoordSys; // overideHitSystem
                    }
                    foreach (var tpsSource in _hitSystem.TpsSources){ // TPS source sepcific, also supoorts legacy param
                        if (tpsSource.SourceDefinition.Referentiel == "custom")
                            tpsSource.SourceDefinition.Referentiel = CustomCoordSys;
                    }

                }

                // This is called even when the file held no usable lines.
                _hitSystem.InitialisationAxesIEC61217();
            }
            catch (Exception e)
            {
                // Any failure while reading or applying the file is fatal, including short lines,
                // numbers that will not parse and the deprecation exceptions. It is logged and
                // shown to the user, and the process exits with code 1.
                log.ErrorFormat("Error on reading config file {0} - {1}", fileName, e.Message);

                string msg = string.Format(Messages.Exception_LeForFicConInc, fileName);
                MessageBox.Show($"{e.Message}{"\r\n\r\n"}{msg}", "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);

                log.Fatal("Exiting CLAS-CC V" + Tools.GetApplicationVersionStr());
                Environment.Exit(1);
            }
        }

        /// <summary>
        /// Field 0 is 0 for a system setting or 1 to 11 for a head, field 1 is the parameter id and
        /// field 3 is the value. A line with fewer than four fields throws
        /// IndexOutOfRangeException, which the caller treats as fatal. Unknown system parameter ids
        /// are ignored.
        /// </summary>
        private void Configuration_valeurs_config(string[] champ)
        {
            int idTeteOuSystem = Convert.ToInt32(champ[0], NumberFormatInfo.InvariantInfo);
            // For files of version 1.0 or older, every line for head 1 is skipped, including its
            // type line, so head 1 is never created.
            if (_paramVersion <= 1.0 && idTeteOuSystem == 1)
                return;
            int paramId = Convert.ToInt32(champ[1], NumberFormatInfo.InvariantInfo);
            switch (idTeteOuSystem)
            {
                case 0:
                    switch (paramId)
                    {
                        case 0:
                            // Uses the invariant culture, so "2.0" reads as 2.0 whatever the
                            // machine's decimal separator is.
                            _paramVersion = Convert.ToDouble(champ[3], CultureInfo.InvariantCulture);
                            break;
                        case 1:
                            GlobalConfiguration.Instance.HitVersion = champ[3];
                            break;
                        case 2:
                            GlobalConfiguration.Instance.Site = string.Format(champ[3], CultureInfo.InvariantCulture);
                            break;
                        case 3:
                            GlobalConfiguration.Instance.IsoDistance = champ[3];
                            break;
                        case 4:
                            GlobalConfiguration.Instance.PhantomFileName = champ[3];
                            break;
                        case 5:
                            // Parsed with the current culture; a value outside the Int16 range
                            // throws OverflowException.
                            GlobalConfiguration.Instance.RailVelocity = Convert.ToInt16(champ[3]);
                            break;
                        case 11:
                            // A valid coordinate string is used as it is. Anything else must be a
                            // legacy name, and legacy names are rejected from version 2.1 on.
                            var coordSysStr = champ[3].Trim();
                            if (Position.ValidateAsACoordinateSystem(coordSysStr))
                            {
                                _hitSystem.CoordinateSystem = coordSysStr;
                            }
                            else {
                                if (_paramVersion >= 2.1)
                                    throw new Exception("Line 11 : Coordinate System names are deprecated");
                                _hitSystem.CoordinateSystem = parseLegacyReferentiel(champ[3]);
                            }
                            break;
                        case 20:
                            // A source line needs 12 fields. Field 3 is the name, 4 the source
                            // type, 5 the directory, 6 the server, 7 the port, 8 the user, 9 the
                            // password, 10 the coordinate system and 11 the date format. Shorter
                            // lines are logged and skipped, not treated as fatal.
                            if (champ.Length >= 12)
                            {
                                var tpsSourceDefinition = new TpsSourceDefinition
                                {
                                    SourceName = champ[3],
                                    Directory = champ[5],
                                    ServerName = champ[6],
                                    Username = champ[8],
                                    Password = champ[9],
                                    DateFormat = champ[11]
                                };
                                var sourceCoordSysStr = champ[10].Trim();
                                if (Position.ValidateAsACoordinateSystem(sourceCoordSysStr)){
                                    tpsSourceDefinition.Referentiel = sourceCoordSysStr;
                                }
                                else {
                                    if (_paramVersion >= 2.1)
                                        throw new Exception("Line 20 : Coordinate System names are deprecated");
                                    tpsSourceDefinition.Referentiel = parseLegacyReferentiel(champ[10]);
                                }

                                // When the parse fails, srcType holds the enum's default value,
                                // and that value is assigned below.
                                if(!Enum.TryParse<TPSSourceTypeEnum>(champ[4], out var srcType)) { 
                                    log.ErrorFormat("Unable to parse tps source type \"{0}\", using \"Filesystem\"", champ[4]);
                                }
                                tpsSourceDefinition.SourceType = srcType;
                                // A port that is not numeric leaves portNum at 0.
                                int.TryParse(champ[7], out var portNum);
                                tpsSourceDefinition.ServerPort = portNum;
                                var tpsSource = TpsSourceFactory.Instance.CreateTpsSource(tpsSourceDefinition);
                                _hitSystem.AddTpsSource(tpsSource);
                            }
                            else
                            {
                                log.WarnFormat("La ligne du fichier de configuration n'a pas le bon nombre de champs : {0}", string.Join(";", champ));
                            }
                            break;
                        case 21:
                            TpsDirectFile = champ[3];
                            break;
                        case 30:
                        case 32:
                            // HitSystem receives the id itself, so it can tell parameters 30 and
                            // 32 apart.
                            _hitSystem.Configure(paramId, champ[3]);
                            break;

                        case 50:
                            // Parameters 50 to 55 fill the custom axis fields used once all lines
                            // are read, and each is rejected from version 2.1 on.
                            // Convert.ToBoolean accepts True or False in any case and throws on
                            // values such as 1.
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 50 : Custom Coordinate System is deprecated");
                            CustomX = (AxeEnum)Enum.Parse(typeof(AxeEnum), champ[3], true);
                            break;
                        case 51:
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 51 : Custom Coordinate System is deprecated");
                            CustomXInverse = Convert.ToBoolean(champ[3], CultureInfo.InvariantCulture.NumberFormat);
                            break;
                        case 52:
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 52 : Custom Coordinate System is deprecated");
                            CustomY = (AxeEnum)Enum.Parse(typeof(AxeEnum), champ[3], true);
                            break;
                        case 53:
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 53 : Custom Coordinate System is deprecated");
                            CustomYInverse = Convert.ToBoolean(champ[3], CultureInfo.InvariantCulture.NumberFormat);
                            break;
                        case 54:
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 54 : Custom Coordinate System is deprecated");
                            CustomZ = (AxeEnum)Enum.Parse(typeof(AxeEnum), champ[3], true);
                            break;
                        case 55:
                            if (_paramVersion >= 2.1)
                                throw new Exception("Line 55 : Custom Coordinate System is deprecated");
                            CustomZInverse = Convert.ToBoolean(champ[3], CultureInfo.InvariantCulture.NumberFormat);
                            break;
                   }
                   break;
                default:
                    // Head ids below 1 or above 11 are silently ignored.
                    if (idTeteOuSystem < 1 || idTeteOuSystem > 11)
                        break;
                    switch (paramId)
                    {
                        case 0:
                            {
                                // A type of E leaves that head undefined, so any parameter lines
                                // for that head then hit the error below.
                                string data = Convert.ToString(champ[3]).Trim();
                                if (data != "E")
                                {
                                    var laserHead = LaserHeadFactory.CreateInstance(idTeteOuSystem, data);
                                    _hitSystem.AddTete(laserHead);
                                }
                                break;
                            }
                        default:
                            // A head's parameter lines must come after its type line (paramId 0).
                            // Otherwise reading stops with an error.
                            if (!_hitSystem.TetesMap.ContainsKey(idTeteOuSystem))
                                throw new Exception(string.Format(Messages.Exception_TetNonDef, idTeteOuSystem));
                            // Every parameter id other than 0 goes to the head's own Configure
                            // along with the raw value.
                            var laserHeadConf = _hitSystem.TetesMap[idTeteOuSystem];
                            laserHeadConf.Configure(paramId, champ[3]);
                            break;
                    }
                   break;
            }
        }

    }
}
