/*
 * Moves the equipment to a list of target positions in automatic, manual or semi-automatic mode,
 * and reports progress to the UI through delegates passed into each call. Every move goes through
 * DeplacementPosition, which asks the movement service to move the current plan's patient. It then
 * shows the axis readings, or on failure shows per-head readings and rethrows a new exception.
 * Automatic mode walks the targets with a pause between them, which StopPositionAutomatique can
 * end through a shared flag. Semi-automatic mode records the points it has reached and uses their
 * count to choose the next point and the button states. SeanceCourante must be set before any
 * move.
 */
using WelviMex.BObjects;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using log4net;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using WelviMex.Hardware;
using MidaTra.Exceptions;

namespace WelviMex.Services.Impl
{
    internal class VirtualSimulationService : IVirtualSimulationService
    {
        private static readonly ILog log = LogManager.GetLogger(typeof(VirtualSimulationService));

        /// <summary>
        /// Obtained once from ServiceFactory in the constructor and used for every move and
        /// position reading.
        /// </summary>
        private IDeplacementService deplacementService;

        private RtPlan seanceCourante;
        public RtPlan SeanceCourante
        {
            get { return seanceCourante; }
            set { seanceCourante = value; }
        }

        /// <summary>
        /// Throws if SeanceCourante has not been set.
        /// </summary>
        public Patient PatientCourant
        {
            get { return seanceCourante.PlanPatient; }
        }

        /// <summary>
        /// Targets in the order they are visited by automatic mode and by
        /// NextPositionSemiAutomatique.
        /// </summary>
        private IList<Position> listePointATraiter;
        /// <summary>
        /// Points already moved to in semi-automatic mode, each added once. Its count acts as the
        /// cursor into listePointATraiter.
        /// </summary>
        private IList<Position> listePointTraite;

        public VirtualSimulationService()
        {
            deplacementService = ServiceFactory.Instance.GetDeplacementService();
            listePointATraiter = new List<Position>();
            listePointTraite = new List<Position>();
        }

        /// <summary>
        /// Set by StopPositionAutomatique and polled by Attente and the automatic loop. It is reset
        /// only when StartPositionAutomatique begins, so a move already under way always finishes.
        /// </summary>
        private bool stopDeroulementAuto;
        /// <summary>
        /// Waits timeout seconds in 100 ms steps and refreshes the page at each step. For example,
        /// timeout 3 gives 30 steps, about 3 s. Zero or a negative value returns at once, and a
        /// stop request ends the wait within about 100 ms.
        /// </summary>
        void Attente(WaitingCallbackDelegate refreshPage, int timeout)
        {

            for (int i = 0; i < timeout * 10; i++)
            {
                refreshPage();
                Thread.Sleep(100);
                if (stopDeroulementAuto)
                    break;
            }
        }

        /// <summary>
        /// The finally block restores the buttons even when a move throws. The exception still
        /// propagates, and the remaining points are skipped.
        /// </summary>
        public void StartPositionAutomatique(int attente, AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, ColorTreeNodeForPositionDelegate colorTreeNode, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            stopDeroulementAuto = false;
            displayButton(false, false, false, false, true, false);
            try
            {
                refreshPage();

                int j = 0;
                // déplacement sur chaque position
                foreach (Position position in listePointATraiter)
                {
                    j++;
                    // Each target is converted into the current HitSystem coordinate system just
                    // before it is moved to.
                    position.Transform(HitSystem.Instance.CoordinateSystem);

                    colorTreeNode(position, Color.LightSteelBlue);

                    DeplacementPosition(position, afficherJournal, afficheDeplacementObtenu, refreshPage);
                    System.Media.SystemSounds.Beep.Play();
                    // j is 1-based, so with 3 targets the pause happens after the first and second
                    // points only.
                    if (!j.Equals(listePointATraiter.Count))
                    {
                        log.DebugFormat("Attente de {0}s", attente);
                        Attente(refreshPage, attente);
                    }

                    // Checked only after the move, beep and pause, so the current point always
                    // completes.
                    if (stopDeroulementAuto)
                        break;
                }
            }
            finally
            {
                displayButton(true, true, true, true, false, true);
            }
        }
        public void StopPositionAutomatique()
        {

            log.DebugFormat("StopPositionAutomatique");
            stopDeroulementAuto = true;
        }
        /// <summary>
        /// Moves to one given point with the same button handling as automatic mode. The point is
        /// not recorded in listePointTraite.
        /// </summary>
        public void StartPositionManuelle(Position positionCourante, AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            displayButton(false, false, false, false, true, false);
            try
            {
                DeplacementPosition(positionCourante, afficherJournal, afficheDeplacementObtenu, refreshPage);
                log.DebugFormat("Positionnement terminé");
            }
            finally
            {
                displayButton(true, true, true, true, false, true);
            }
        }
               
        public void StartPositionSemiAuto(AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNode, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            log.DebugFormat("Debut du positionnement {0}", typePosition);
            // Always starts from the first target. ElementAt throws if the list is empty.
            Position positionCourante = listePointATraiter.ElementAt(0);
            displayButton(true, false, false, false, false, false);            
            ApplyPositionSemiAutomatique(positionCourante, displayButton, afficherJournal, refreshPage, displayButonSA, colorTreeNode, typePosition, afficheDeplacementObtenu);
        }

        public void NextPositionSemiAutomatique(AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNode, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            // The number of done points is the index of the next one: with 2 done, index 2, the
            // third target, is chosen. Once all targets are done, the index is out of range.
            Position positionCourante = listePointATraiter.ElementAt(listePointTraite.Count);
            ApplyPositionSemiAutomatique(positionCourante, displayButton, afficherJournal, refreshPage, displayButonSA, colorTreeNode, typePosition, afficheDeplacementObtenu);
        }

        public void PreviousPositionSemiAutomatique(AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButonSA, ColorTreeNodeForPositionDelegate colorTreeNode, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            // Moves to the most recently recorded point. Last() throws if no point has been done
            // yet.
            Position positionCourante = listePointTraite.Last();
            ApplyPositionSemiAutomatique(positionCourante, displayButton, afficherJournal, refreshPage, displayButonSA, colorTreeNode, typePosition, afficheDeplacementObtenu);
        }

        /// <summary>
        /// The finally block runs even when the move throws, so the point is still recorded and the
        /// buttons updated before the exception leaves.
        /// </summary>
        private void ApplyPositionSemiAutomatique(Position positionCourante, AfficheBoutonDelegate displayButton, AfficheTextToJournalDelegate afficherJournal, WaitingCallbackDelegate refreshPage, AfficherBoutonPanelSemiAutomatiqueDelegate displayButtonSA, ColorTreeNodeForPositionDelegate colorTreeNode, string typePosition, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {          
            try
            {                
                log.DebugFormat("Positionnement en cours du point X : {0}, Y : {1}, Z  : {2}", positionCourante.XCoordinate, positionCourante.YCoordinate, positionCourante.ZCoordinate);              
                displayButtonSA(false, false, false);
                positionCourante.Transform(HitSystem.Instance.CoordinateSystem);
                colorTreeNode(positionCourante, Color.LightSteelBlue);
                refreshPage();
                DeplacementPosition(positionCourante, afficherJournal, afficheDeplacementObtenu, refreshPage);                
            }
            finally
            {
                log.DebugFormat("Positionnement terminé");
                refreshPage();
                // Contains prevents duplicates, so moving to a recorded point again leaves the
                // count unchanged.
                if(!listePointTraite.Contains(positionCourante))
                    listePointTraite.Add(positionCourante);                
                // The flags depend on progress. With one target, all three are false. When every
                // target is done, the flags are (false, true, false). With one point done, they
                // are (true, false, false). Otherwise, for example 2 of 4 done, they are (true,
                // true, false).
                if (listePointATraiter.Count == 1 && displayButtonSA != null)
                {
                    displayButtonSA(false, false, false);
                }
                else if (listePointTraite.Count == listePointATraiter.Count && displayButtonSA != null)
                {
                    displayButtonSA(false, true, false);
                }
                else if (listePointTraite.Count == 1 && displayButtonSA != null)
                {
                    displayButtonSA(true, false, false);
                }
                else if(displayButtonSA != null)
                {
                    displayButtonSA(true, true, false);
                }                
                // The main buttons are restored here only when the target list is empty.
                if(listePointATraiter.Count.Equals(0))
                {
                    displayButton(true, true, true, true, false, true);
                }                
                System.Media.SystemSounds.Beep.Play();
                refreshPage();
            }
        }

        private void DeplacementPosition(Position position,
            AfficheTextToJournalDelegate afficherJournal, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu, WaitingCallbackDelegate callback)
        {
            // Receives the positions read back after the move, not the requested target.
            Position positionObtenue = new Position();
            try
            {
                // The callback is passed on so the page keeps refreshing during the move.
                deplacementService.Deplacement(PatientCourant, position, callback);
                GetafficheDeplacementObtenu(positionObtenue, afficheDeplacementObtenu);
            }
            catch (DeplacementException ex)
            {
                // Each inner message is written to the journal and logged, then replaced by a new
                // exception carrying one summary message built from Exception_ProLorDep.
                List<string> messagesTous = new List<string>();
                GetAfficheDeplacementObtenuCasEchecDeplacement(positionObtenue, afficheDeplacementObtenu);

                messagesTous.Add(string.Format(Messages.Exception_ProLorDep, Environment.NewLine, ex.Message));
                foreach (var item in ex.Messages)
                {
                    afficherJournal(DateTime.Now, item, null);
                }
                log.Error(ex);
                throw new DeplacementException(messagesTous);
            }
            catch (HardwareException ex)
            {
                // Journaled and logged, then rethrown as a new HardwareException whose message is
                // formatted with Exception_ProLorDep.
                afficherJournal(DateTime.Now, ex.Message, null);
                log.Error(ex);
                throw (new HardwareException(string.Format(Messages.Exception_ProLorDep, ex.Message)));
            }
            catch (ThreadAbortException ex)
            {
                // An aborted move thread is journaled and reported to the caller as a
                // HardwareException with Exception_IntDepUti.
                afficherJournal(DateTime.Now, ex.Message, null);
                log.Error(ex);
                throw (new HardwareException(string.Format(Messages.Exception_IntDepUti)));
            }
        }

        private void GetafficheDeplacementObtenu(Position deplacement, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            deplacement.XCoordinate = deplacementService.getCurrentPosition(AxeEnum.X);
            deplacement.YCoordinate = deplacementService.getCurrentPosition(AxeEnum.Y);
            deplacement.ZCoordinate = deplacementService.getCurrentPosition(AxeEnum.Z);


            // An axis reading equal to AxisNotOnLine marks that axis as off line. For example, if
            // Y reads that value, the journal gets Journal_AtLeastOneAxisOffLine in red instead of
            // the green head-move message.
            bool allAxesOnLine = deplacement.XCoordinate != deplacementService.AxisNotOnLine
                && deplacement.YCoordinate != deplacementService.AxisNotOnLine
                && !(deplacement.ZCoordinate == deplacementService.AxisNotOnLine);

            afficheDeplacementObtenu(DateTime.Now, allAxesOnLine ? Messages.Journal_DeplacementTete : Messages.Journal_AtLeastOneAxisOffLine, deplacement, allAxesOnLine ? Color.LightGreen : Color.IndianRed);
        }

        private void GetAfficheDeplacementObtenuCasEchecDeplacement(Position deplacement, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu)
        {
            // Shows one red row per head for each axis in turn, X then Y then Z, using the current
            // coordinate system.
            IList<ILaserHead> tetesX = deplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.X);
            AffichePositionTete(deplacement, Color.IndianRed, afficheDeplacementObtenu, tetesX, AxeEnum.X);

            IList<ILaserHead> tetesY = deplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Y);
            AffichePositionTete(deplacement, Color.IndianRed, afficheDeplacementObtenu, tetesY, AxeEnum.Y);

            IList<ILaserHead> tetesZ = deplacementService.GetTetes(HitSystem.Instance, HitSystem.Instance.CoordinateSystem, AxeEnum.Z);
            AffichePositionTete(deplacement, Color.IndianRed, afficheDeplacementObtenu, tetesZ, AxeEnum.Z);
        }
        /// <summary>
        /// The same deplacement object is overwritten for every head, with only the chosen axis set
        /// and the other two zeroed. Each delegate call therefore sees the values current at that
        /// moment, and an empty head list shows nothing.
        /// </summary>
        private void AffichePositionTete(Position deplacement, Color couleur, AfficheDeplacementObtenuDelegate afficheDeplacementObtenu, IList<ILaserHead> tetes, AxeEnum axe)
        {

            string message = string.Empty;
            foreach (ILaserHead tete in tetes)
            {
                message = string.Format(Messages.Journal_PositionTeteErreur, tete.TypeTete);
                deplacement.XCoordinate = (axe == AxeEnum.X ? deplacementService.getCurrentPosition(tete) : 0);
                deplacement.YCoordinate = (axe == AxeEnum.Y ? deplacementService.getCurrentPosition(tete) : 0);
                deplacement.ZCoordinate = (axe == AxeEnum.Z ? deplacementService.getCurrentPosition(tete) : 0);
                afficheDeplacementObtenu(DateTime.Now, message, deplacement, couleur);
            }
        }
        
        public IList<Position> ListePointATraiter
        {
            get
            {
                return listePointATraiter;
            }
            set
            {
                // Replacing the targets does not clear listePointTraite, which still drives the
                // semi-automatic cursor.
                listePointATraiter = value;
            }
        }
        public IList<Position> ListePointTraiter
        {
            get
            {
                return listePointTraite;
            }
            set
            {
                listePointTraite = value;
            }
        }        
    }
}
