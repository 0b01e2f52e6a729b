/*
 * Process-wide singleton holding one instance of each service. CreateBaseServices must run first
 * to build the configuration, deplacement, calibration and etalonnage services, which the Get
 * methods then return. Each Create method builds its service on the first call and returns that
 * same instance afterward.
 */
using System;
using System.Windows.Forms;
using WelviMex.Services.Impl;
using log4net;
using ZalvariaUtil;

namespace WelviMex.Services;

public class ServiceFactory
{
    public static ServiceFactory Instance { get; } = new ServiceFactory();


    private ICalibrationService _calibrationService;
    private IConfigurationService _configurationService;
    private IDeplacementService _deplacementService;
    private IVirtualSimulationService _deroulementSeanceService;
    private IEtalonnageService _etalonnageService;
    private IAutoTestService _autoTestService;
    private ITpsService _tpsService;
    private IControleQualiteService _controleQualiteService;
    private IArchivageService _archivageService;
    private IUtilisateurService _utilisateurService;
    private readonly ILog _log = LogManager.GetLogger("ServiceFactory");

    private ServiceFactory()
    {
    }

    /// <summary>
    /// Before this runs, the Get methods return null. Any exception from these constructors ends
    /// the process through InitializationFailed.
    /// </summary>
    public void CreateBaseServices(string configName)
    {
        _log.Info($"Starting {Application.ProductName} V{Tools.GetApplicationVersionStr()}  {configName}");
        try
        {
            _configurationService = new ConfigurationService(configName);
            _deplacementService = new DeplacementService();
            _calibrationService = new CalibrationService();
            _etalonnageService = new EtalonnageService();
        }
        catch (TypeInitializationException e)
        {
            InitializationFailed(e.InnerException);
        }
        catch (Exception e)
        {
            InitializationFailed(e);
        }
    }

    /// <summary>
    /// Logs to the console and log4net, shows the message in a blocking box, then exits with code
    /// -2; it never returns.
    /// </summary>
    private void InitializationFailed(Exception e)
    {
        Console.WriteLine(e);
        _log.Error(e);
        MessageBox.Show(e.Message);
        _log.Fatal($"Exiting {Application.ProductName} V{Tools.GetApplicationVersionStr()}");
        Environment.Exit(-2);
    }

    public IConfigurationService GetConfigurationService()
    {
        return _configurationService;
    }

    public IDeplacementService GetDeplacementService()
    {
        return _deplacementService;
    }

    public ICalibrationService GetCalibrationService()
    {
        return _calibrationService;
    }

    public IEtalonnageService GetEtalonnageService()
    {
        return _etalonnageService;
    }

    public IVirtualSimulationService CreateDeroulementSeanceService()
    {
        return _deroulementSeanceService ?? (_deroulementSeanceService = new VirtualSimulationService());
    }

    public IAutoTestService CreateAutoTestService()
    {
        return _autoTestService ?? (_autoTestService = new AutoTestService());
    }

    public ITpsService CreateTpsService()
    {
        return _tpsService ?? (_tpsService = new TpsService());
    }

    /// <summary>
    /// Built through CreateArchivageService so it shares the single archiving instance, whose
    /// constructor creates the archive folders.
    /// </summary>
    public IControleQualiteService CreateControleQualiteService()
    {
        return _controleQualiteService ?? (_controleQualiteService = new ControleQualiteService
            { ArchivageService = CreateArchivageService() });
    }

    public IArchivageService CreateArchivageService()
    {
        return _archivageService ?? (_archivageService = new ArchivageService());
    }

    public IUtilisateurService CreateUtilisateurService()
    {
        return _utilisateurService ?? (_utilisateurService = new UtilisateurService());
    }
}
