/*
 * Moves the positioning system to target positions and reads back the current position of each
 * axis from the laser heads, relative to a displaced origin that the service keeps. A move
 * converts the target to IEC 61217 coordinates, adds the origin and hands the result to the
 * HitSystem singleton. Whether the move succeeds or fails, the requested and reached positions are
 * then logged to the quality-control service. To read a position, a unit vector is built in the
 * requested frame and converted to IEC: its non-zero component chooses the X, Y or Z head list,
 * and its sign tells whether readings and limits are negated. The origin is set from current
 * readings or reset to zero, and it is subtracted from the per-axis positions and limits that are
 * reported.
 */
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Hardware.Impl;
using WelviMex.Properties;
using log4net;
using System;
using System.Collections.Generic;
using System.Linq;

namespace WelviMex.Services.Impl
{
    /// <summary>
    /// Courant = Position réelle du système (Ciel de tête)
    /// </summary>
    public class DeplacementService : IDeplacementService
    {
        /// <summary>
        /// Sentinel for an axis that cannot be read. It is exposed as AxisNotOnLine, and the read
        /// methods compare against it as a Double.
        /// </summary>
        private const Int32 BADSTATUS = 9999;

        public Int32 AxisNotOnLine
        {
            get
            {
                return BADSTATUS;
            }
        }

        /// <summary>
        /// Displaced origin shared by moves, reads and QA logging. SetLaserOrigin fills it from
        /// readings taken in the "XYZ" referentiel, and ResetLaserOrigin zeroes it. It is mutated
        /// in place rather than replaced.
        /// </summary>
        private Position laserDisplacedOrigin = new Position(0, 0, 0);
        static readonly ILog log = LogManager.GetLogger(typeof(DeplacementService));

        /// <summary>
        /// Both public Deplacement overloads end here. A null patient is logged with an empty
        /// TpsId.
        /// </summary>
        private void deplacement(Patient patient, Position position, WaitingCallbackDelegate callback)
        {
            IHitSystem hitSystem = HitSystem.Instance;

            try
            {
                // Conversion du referentiel de la position cible en coordonnées IEC
                // et prise en compte de l'origine
                Position iecTarget = position.ToIec61217() + laserDisplacedOrigin;

                // The callback runs before the move is issued, and its return value is not used
                // here.
                if (callback != null)
                {
                    callback();
                }

                // MoveTo reports problems as a list of messages rather than throwing. RunControl
                // runs whatever the list holds, and duplicate messages are removed before the list
                // is raised.
                List<String> deplacementPb = hitSystem.MoveTo(iecTarget);
                hitSystem.RunControl();

                if (deplacementPb.Count > 0)
                {
                    throw new DeplacementException(deplacementPb.Distinct().ToList());

                }
            }
            catch (Exception ex)
            {
                // Every failure in the try block, including the problem-list exception above, is
                // rethrown as a new DeplacementException that holds only the caught exception's
                // Message.
                throw new DeplacementException(new List<String> { ex.Message });
            }
            finally
            {
                // Mise à jour du fichier de suivi QA
                try
                {
                    // This runs on success and failure alike, so the QA log records where the axes
                    // actually ended up. An offline axis is logged as the sentinel value.
                    Position coordinates = new Position(hitSystem.CoordinateSystem,
                                                        getCurrentPosition(AxeEnum.X),
                                                        getCurrentPosition(AxeEnum.Y),
                                                        getCurrentPosition(AxeEnum.Z));
                    // The requested target and the origin are transformed to the system's current
                    // coordinate system, so all three logged positions share the frame of the
                    // reached coordinates.
                    ServiceFactory.Instance.CreateControleQualiteService().addMovementQALog(patient == null ? "" : patient.TpsId,
                                                                                            position.Transform(hitSystem.CoordinateSystem),
                                                                                            coordinates,
                                                                                            laserDisplacedOrigin.Transform(hitSystem.CoordinateSystem));
                }
                catch (Exception e1)
                {
                    // A logging failure is only written to the log, so it never replaces the
                    // outcome of the move.
                    log.Error(e1);
                }
            }
        }

        public void Deplacement(Patient patient, Position position, WaitingCallbackDelegate callback)
        {
            deplacement(patient, position, callback);
        }

        public void Deplacement(Position position, WaitingCallbackDelegate callback)
        {
            deplacement(null, position, callback);
        }

        /// <summary>
        /// The lowest usable target is the highest of the heads' minimum limits, so every head on
        /// the axis can reach it. On an inverted IEC axis, a head's minimum is its negated IEC
        /// maximum.
        /// </summary>
        public Double getMinPosition(AxeEnum axe)
        {
            Position axePosition = GetIECAxisPosition(HitSystem.Instance.CoordinateSystem, axe);

            IList<ILaserHead> tetes = GetTetesIEC(axePosition);

            if (tetes.Count == 0)
            {
                // An axis with no heads has no limit to report.
                throw new DeplacementException(new List<String> { Messages.Exception_DeplacementTeteX });
            }

            Double result = Double.MinValue;
            foreach (ILaserHead tete in tetes)
            {
                Double limite = isIECInverted(axePosition) ? -tete.LaserIECPosMax : tete.LaserIECPosMin;
                if (limite > result)
                {
                    result = limite;
                }
            }
            // The origin is subtracted and 0.2 added before truncating toward zero. For example, a
            // limit of -120.5 with a zero origin gives -120.3 and then -120.
            return Math.Truncate(result - getOriginXYZ(axePosition) + 0.2);
        }

        /// <summary>
        /// Mirror of getMinPosition: the result is the lowest of the heads' maximum limits, using
        /// the negated IEC minimum on an inverted axis.
        /// </summary>
        public Double getMaxPosition(AxeEnum axe)
        {
            Position axePosition = GetIECAxisPosition(HitSystem.Instance.CoordinateSystem, axe);

            IList<ILaserHead> tetes = GetTetesIEC(axePosition);

            if (tetes.Count == 0)
            {
                throw new DeplacementException(new List<String> { Messages.Exception_DeplacementTeteX });
            }

            Double result = Double.MaxValue;
            foreach (ILaserHead tete in tetes)
            {
                Double limite = isIECInverted(axePosition) ? -tete.LaserIECPosMin : tete.LaserIECPosMax;
                if (limite < result)
                {
                    result = limite;
                }
            }
            // Here 0.2 is subtracted before truncating. For example, a limit of 150.7 with an
            // origin of 10 gives 140.5 and then 140.
            return Math.Truncate(result - getOriginXYZ(axePosition) - 0.2);
        }

        /// <summary>
        /// Averages all heads of the axis. Returns the offline sentinel as soon as one head is
        /// offline or the heads disagree. An axis with no heads reads 0, minus the origin.
        /// </summary>
        private Double getCurrentPosition(String referentiel, AxeEnum axe)
        {
            Position axePosition = GetIECAxisPosition(referentiel, axe);

            IList<ILaserHead> tetes = GetTetesIEC(axePosition);

            double value = 0;
            if (tetes.Count > 0)
            {
                IList<Double> resultPerTete = new List<Double>(tetes.Count);
                foreach (ILaserHead tete in tetes)
                {
                    Double pos = getCurrentIECPosition(tete);
                    // A single offline head makes the whole axis read as offline, before any
                    // averaging takes place.
                    if (pos == AxisNotOnLine)
                    {
                        return AxisNotOnLine;
                    }
                    resultPerTete.Add(isIECInverted(axePosition) ? -pos : pos);
                }

                // Max-Min permet de tester la dispersion entre les têtes
                if (Math.Abs(resultPerTete.Max() - resultPerTete.Min()) < 0.4)
                {
                    // The spread must stay under 0.4. Heads at 10.1 and 10.3 differ by 0.2 and
                    // average to 10.2, while heads at 10.1 and 10.6 differ by 0.5 and yield the
                    // sentinel.
                    value = resultPerTete.Average();
                }
                else
                {
                    return AxisNotOnLine;
                }
            }
            // The sentinel cases return early, so the origin is subtracted only from real
            // readings.
            return value - getOriginXYZ(axePosition);
        }

        /// <summary>
        /// Reads in the system's current coordinate system, whereas SetLaserOrigin calls the
        /// private overload with "XYZ".
        /// </summary>
        public Double getCurrentPosition(AxeEnum axe)
        {
            return getCurrentPosition(HitSystem.Instance.CoordinateSystem, axe);
        }

        /// <summary>
        /// Single-head position in the current frame, sign-flipped when the IEC axis is inverted;
        /// the offline sentinel is returned as is. The displaced origin is not applied here.
        /// </summary>
        public Double getCurrentPosition(ILaserHead laserHead)
        {
            Position laserPosition = GetIECAxisPosition(HitSystem.Instance.CoordinateSystem, laserHead.IEC61217Axe);

            Double result = getCurrentIECPosition(laserHead);
            if (!isIECInverted(laserPosition) || result == AxisNotOnLine)
            {
                return result;
            }
            else
            {
                return -result;
            }
        }

        /// <summary>
        /// Raw IEC reading with no sign or origin handling. An offline head gives the sentinel
        /// instead of a position.
        /// </summary>
        private Double getCurrentIECPosition(ILaserHead laserHead)
        {
            if (!laserHead.OnLine)
            {
                return AxisNotOnLine;
            }
            return laserHead.IECPosLaser;
        }

        /// <summary>
        /// Expects a unit axis vector from GetIECAxisPosition; the origin takes the sign of the
        /// axis, so an inverted axis reads its origin inverted too.
        /// </summary>
        private Double getOriginXYZ(Position axePosition)
        {
            Double result;
            // If neither X nor Y has magnitude 1, the Z component is used. For an axis vector
            // (0,-1,0) and an origin Y of 25, the result is -25.
            if (Math.Abs(axePosition.XCoordinate) == 1)
            {
                result = axePosition.XCoordinate * laserDisplacedOrigin.XCoordinate;
            }
            else if (Math.Abs(axePosition.YCoordinate) == 1)
            {
                result = axePosition.YCoordinate * laserDisplacedOrigin.YCoordinate;
            }
            else
            {
                result = axePosition.ZCoordinate * laserDisplacedOrigin.ZCoordinate;
            }
            return result;
        }

        /// <summary>
        /// Exposes the same head list that the position reads use for this axis in the given
        /// referentiel.
        /// </summary>
        public IList<ILaserHead> GetTetes(IHitSystem systemZalvaria, String referentiel, AxeEnum axe)
        {
            Position axePosition = GetIECAxisPosition(referentiel, axe);
            return GetTetesIEC(axePosition);
        }

        /// <summary>
        /// The origin is reset first, so the XYZ readings below are raw positions and not relative
        /// to the previous origin. If a head is offline or the heads disagree, the origin stays
        /// reset and a DeplacementException is thrown.
        /// </summary>
        public void SetLaserOrigin(IHitSystem systemZalvaria)
        {
            ResetLaserOrigin();
            laserDisplacedOrigin.XCoordinate = getCurrentPosition("XYZ", AxeEnum.X);
            laserDisplacedOrigin.YCoordinate = getCurrentPosition("XYZ", AxeEnum.Y);
            laserDisplacedOrigin.ZCoordinate = getCurrentPosition("XYZ", AxeEnum.Z);
            // All three axes are read before the check, so a failure on X does not stop Y and Z
            // from being read.
            if (new[] { laserDisplacedOrigin.XCoordinate, laserDisplacedOrigin.YCoordinate, laserDisplacedOrigin.ZCoordinate }.Contains(AxisNotOnLine))
            {
                ResetLaserOrigin();
                throw new DeplacementException(new List<String> { Messages.Journal_AtLeastOneAxisOffLine });
            }
        }

        /// <summary>
        /// Zero on all three axes is also what GetLaserOrigin treats as having no displaced origin.
        /// </summary>
        public void ResetLaserOrigin()
        {
            laserDisplacedOrigin.XCoordinate = 0;
            laserDisplacedOrigin.YCoordinate = 0;
            laserDisplacedOrigin.ZCoordinate = 0;
        }

        public String GetLaserOrigin(IHitSystem systemZalvaria)
        {

            // An origin of exactly zero on every axis reports the fixed label instead of
            // coordinates, including when it was set from readings that were all zero.
            if (laserDisplacedOrigin.XCoordinate == 0 && laserDisplacedOrigin.YCoordinate == 0 && laserDisplacedOrigin.ZCoordinate == 0)
            {
                return "CT";
            }
            Position p = laserDisplacedOrigin.Transform(systemZalvaria.CoordinateSystem);
            // Otherwise the origin is shown in the given system's frame with one decimal, for
            // example "12.0 / -3.5 / 0.0".
            return String.Format("{0:F1} / {1:F1} / {2:F1}", p.XCoordinate, p.YCoordinate, p.ZCoordinate);

        }

        /// <summary>
        /// Builds a unit vector along the requested axis in the given referentiel and converts it
        /// to IEC 61217. The converted vector's non-zero component and its sign then say which IEC
        /// axis and direction the request maps to.
        /// </summary>
        private Position GetIECAxisPosition(String referentiel, AxeEnum axe)
        {
            Position position = new Position();
            position.CoordinateSystem = referentiel;
            switch (axe)
            {
                case AxeEnum.X:
                    position.XCoordinate = 1;
                    break;
                case AxeEnum.Y:
                    position.YCoordinate = 1;
                    break;
                case AxeEnum.Z:
                    position.ZCoordinate = 1;
                    break;
            }
            return position.ToIec61217();
        }

        /// <summary>
        /// The first non-zero component, checked in the order X, Y, Z, chooses the head list. A
        /// vector with zero X and Y selects Z.
        /// </summary>
        private static IList<ILaserHead> GetTetesIEC(Position position)
        {
            IList<ILaserHead> tetes;
            if (position.XCoordinate != 0)
            {
                tetes = HitSystem.Instance.TetesX;
            }
            else if (position.YCoordinate != 0)
            {
                tetes = HitSystem.Instance.TetesY;
            }
            else
            {
                tetes = HitSystem.Instance.TetesZ;
            }
            return tetes;
        }

        /// <summary>
        /// Uses the same X, Y, Z precedence as GetTetesIEC, so the sign is read from the component
        /// that chose the heads.
        /// </summary>
        private static Boolean isIECInverted(Position pos)
        {
            bool inverted = false;
            if (pos.XCoordinate != 0)
            {
                inverted = pos.XCoordinate < 0;
            }
            else if (pos.YCoordinate != 0)
            {
                inverted = pos.YCoordinate < 0;
            }
            else
            {
                inverted = pos.ZCoordinate < 0;
            }
            return inverted;
        }
    }
}
