/*
 * Declares shared contracts: callback delegates for display and progress, a linearization
 * interface, a cell value struct, the axis enum, and an interface over a set of laser heads and
 * TPS sources.
 */
using System;
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.TPS;
using System.Collections.Generic;
using System.Drawing;
using ATBLib;

namespace WelviMex
{
    public delegate void AfficheBoutonDelegate(bool activeSemiAutomatique, bool activeManuelle, bool activeAutomatique, bool activeEcranPrincipal, bool activeSablier, bool activeChampsTreeView);
    public delegate void AfficheDeplacementObtenuDelegate(DateTime posDate, string posType, Position deplacementCurrent, Color couleur);
    public delegate void AfficheTextToJournalDelegate(DateTime posDate, string posType, Position posCurrent);    
    public delegate void AfficherBoutonPanelSemiAutomatiqueDelegate(bool activeNext, bool activePrec, bool activeDemarrer);
    public delegate bool AutoTestProgressDelegate(int min, int max, int value);
    public delegate bool ProcessProgressDelegate(double processMin, double processMax, double processValue, double value);
    public delegate bool ProgressDelegate(int value);
    /// <summary>
    /// Stepper.WaitDone calls this repeatedly while waiting; returning true aborts the wait with
    /// InterruptedException.
    /// </summary>
    public delegate bool WaitingCallbackDelegate();
    public delegate void ColorTreeNodeForPositionDelegate(Position position, Color? couleur);

    /// <summary>
    /// The context is passed by reference, so changes the callee makes are seen by the caller.
    /// </summary>
    public delegate bool CalibrationProgressDelegate(ref CalibrationProgressContext context);
    
    public interface ILinearization
    {
        double DirectLinearization(double x);
        double InverseLinearization(double y);
        void Record();
        void Reset();
        void Chargement();
        void RecordLog(bool isVal, double[,] resultats, int nbpts, double offsetOrigineEtalon, double offsetCodeurOrigineEtalon, bool manu);
        void CalculCoefficientsPoly(double[,] resultats);
        int NodeNumbers { get; }
    }

    /// <summary>
    /// Mutable value type: a Cell read from a List is a copy, so changing it leaves the stored
    /// element unchanged.
    /// </summary>
    public struct Cell
    {
        public int Channel;
        public bool Valid;
        public double Value;
    }
}

namespace WelviMex.Hardware
{
    /// <summary>
    /// Aucun names no axis, and Position.Get throws for it.
    /// </summary>
    public enum AxeEnum
    {
        Aucun,
        X,
        Y,
        Z
    }
    /// <summary>
    /// TetesX, TetesY and TetesZ group the heads by axis, and TetesMap keys them by an integer.
    /// </summary>
    public interface IHitSystem
    {
        IDictionary<int, ILaserHead> TetesMap { get; }
        IList<ILaserHead> TetesX { get; }
        IList<ILaserHead> TetesY { get; }
        IList<ILaserHead> TetesZ { get; }
        IList<ILaserHead> TetesOnline { get; }
        IList<ILaserHead> TetesCalibrableAuto { get; }
        IList<ITpsSource> TpsSources { get; }
        string CoordinateSystem { get; set; }
        bool IsOnline { get; }

        void AddTete(ILaserHead laserHead);
        void ReInitialisationTete(ProgressDelegate progress, ILaserHead laserHead, bool skiphmg);
        void InitialisationAxesIEC61217();
        void Shutdown();
        void Configure(int idpar, string strpar);
        string ComPort { get; }
        void RunControl();
        List<string> MoveTo(Position iecPosition);
        void GoToCalibration();
        void GotoNewCalibration(IDictionary<ILaserHead, Calibration> calibrationRouges, IDictionary<ILaserHead, Calibration> calibrationVertes);
        void SwitchOffAllLaser();
        void SwitchAllLaserToInitialColor();
        void AddTpsSource(ITpsSource source);
        void AddHeadStatusChangeHandler(StatutTeteChangeEventHandler displayHandler);
        void RemoveHeadStatusChangeHandler(StatutTeteChangeEventHandler displayHandler);
        void Start(ProgressDelegate progressDelegate, bool skipHoming = true, bool dothrow = false);
        void Reconnect(ProgressDelegate progressDelegate, bool skipHoming = true, bool dothrow = false);
        void Stop();
        void MonitorAll();
        void ChargementEtalonnage();
    }

    
}
