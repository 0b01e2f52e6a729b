/*
 * Holds a 3-D point with a comment and the name of the axis convention it is expressed in, and
 * converts the point between conventions. A convention is a three-letter arrangement of X, Y and
 * Z. Each letter gives the reference axis that the stored X, Y or Z coordinate lies on, and a
 * lowercase letter means that axis is reversed. Transform routes every conversion through the
 * reference "XYZ" convention: ToIec61217 maps into it and FromIec61217 maps out of it. Both start
 * from a private field-by-field copy and overwrite only the coordinates that the letters move or
 * negate.
 */
using System;
using WelviMex.Hardware;

namespace WelviMex.BObjects
{
    public class Position
    {
        public int PositionId { get; set; }

        /// <summary>
        /// Coordonnee en X
        /// </summary>
        public double XCoordinate { get; set; }

        /// <summary>
        /// Coordonnee en Y
        /// </summary>
        public double YCoordinate { get; set; }

        /// <summary>
        /// Coordonnee en Z
        /// </summary>
        public double ZCoordinate { get; set; }

        /// <summary>
        /// Description texte saisie par l'utilisateur
        /// </summary>
        public string Comment { get; set; }

        /// <summary>
        /// Nom du systeme de coordonnees
        /// </summary>
        public string CoordinateSystem { get; set; }

        /// <summary>
        /// Name of the reference convention. Its letters are uppercase and in natural order, so
        /// coordinates in it need no mapping.
        /// </summary>
        public const string IEC61217 = "XYZ";

        #region Constructors
        public Position(string coordinateSystem, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            CoordinateSystem = coordinateSystem;
            XCoordinate = xCoordinate;
            YCoordinate = yCoordinate;
            ZCoordinate = zCoordinate;
        }
        
        /// <summary>
        /// Without a convention argument, the point is taken to be already in the reference
        /// convention.
        /// </summary>
        public Position(double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.CoordinateSystem = IEC61217;
            this.XCoordinate = xCoordinate;
            this.YCoordinate = yCoordinate;
            this.ZCoordinate = zCoordinate;
        }

        public Position(string coordinateSystem, double xCoordinate, double yCoordinate, double zCoordinate, string comment)
        {
            CoordinateSystem = coordinateSystem;
            XCoordinate = xCoordinate;
            YCoordinate = yCoordinate;
            ZCoordinate = zCoordinate;
            Comment = comment;
        }

        /// <summary>
        /// Leaves CoordinateSystem and Comment null. A null convention fails validation, so
        /// converting such a point throws.
        /// </summary>
        public Position() {}

        /// <summary>
        /// Used by the conversions so that PositionId and Comment carry over to the converted
        /// point.
        /// </summary>
        private Position(Position p)
        {
            PositionId = p.PositionId;
            XCoordinate = p.XCoordinate;
            YCoordinate = p.YCoordinate;
            ZCoordinate = p.ZCoordinate;
            Comment = p.Comment;
            CoordinateSystem = p.CoordinateSystem;
        }
        #endregion

        /// <summary>
        /// Adds component by component, keeps p1's convention and joins the two comments with no
        /// separator. For example, (1,2,3) + (0.5,0,-1) in "XYZ" gives (1.5,2,2). Mixing
        /// conventions throws ArgumentException instead of converting, and the result's PositionId
        /// is 0.
        /// </summary>
        public static Position operator +(Position p1, Position p2)
        {
            if (p1.CoordinateSystem != p2.CoordinateSystem)
                throw new ArgumentException("Adding two Position Not having the same Referentiel");

            return new Position(p1.CoordinateSystem,
                p1.XCoordinate + p2.XCoordinate,
                p1.YCoordinate + p2.YCoordinate,
                p1.ZCoordinate + p2.ZCoordinate,
                p1.Comment + p2.Comment);
        }

        /// <summary>
        /// Prints each coordinate with one decimal, e.g. 1.24/-3/0 in "XYZ" with comment "a" gives
        /// "1.2/-3.0/0.0 (XYZ) [a]"; the decimal separator follows the current culture.
        /// </summary>
        public override string ToString() => $"{XCoordinate:F1}/{YCoordinate:F1}/{ZCoordinate:F1} ({CoordinateSystem}) [{Comment}]";

        /// <summary>
        /// AxeEnum.Aucun, or any value other than X, Y or Z, throws ArgumentOutOfRangeException.
        /// </summary>
        public double Get(AxeEnum axe)
        {
            switch (axe)
            {
                case AxeEnum.X:
                    return XCoordinate;
                case AxeEnum.Y:
                    return YCoordinate;
                case AxeEnum.Z:
                    return ZCoordinate;
                default:
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Returns this same instance, not a copy, when the conventions already match. Any other
        /// pair goes through the reference convention, so "YXZ" to "xYZ" maps into "XYZ" first and
        /// then out of it. Either step throws NotImplementedException if its convention fails
        /// validation.
        /// </summary>
        public Position Transform(string desiredCoordinateSystem)
        {
            if (CoordinateSystem == desiredCoordinateSystem)
                return this;
            if (CoordinateSystem == IEC61217)
                return FromIec61217(desiredCoordinateSystem);
            if (desiredCoordinateSystem == IEC61217)
                return ToIec61217();

            return ToIec61217().FromIec61217(desiredCoordinateSystem);
        }

        /// <summary>
        /// Checks only the shape of the name: exactly three characters that contain X, Y and Z in
        /// any case. "yxZ" passes, while "XXY" and null fail. Case is ignored here, but the
        /// conversions read a lowercase letter as a reversed axis.
        /// </summary>
        public static bool ValidateAsACoordinateSystem(string str)
        {
            var up = str?.ToUpper();
            return up?.Length == 3 && up.Contains("X") && up.Contains("Y") && up.Contains("Z");
        }

        /// <summary>
        /// Puts each stored coordinate on the reference axis named by its letter. The copy already
        /// holds the unmoved values, so each switch leaves out its identity letter. Example: "YXZ"
        /// with (1,2,3) — letter Y sets reference Y to 1, letter X sets reference X to 2, and Z
        /// keeps 3, giving (2,1,3). "xYZ" turns (1,2,3) into (-1,2,3).
        /// </summary>
        public Position ToIec61217()
        {
            if (!ValidateAsACoordinateSystem(CoordinateSystem))
                throw new NotImplementedException();

            var iecPosition = new Position(this)
            {
                CoordinateSystem = IEC61217
            };
            switch (CoordinateSystem[0])
            {
                case 'x':
                    iecPosition.XCoordinate = -XCoordinate;
                    break;
                case 'Y':
                    iecPosition.YCoordinate = XCoordinate;
                    break;
                case 'y':
                    iecPosition.YCoordinate = -XCoordinate;
                    break;
                case 'Z':
                    iecPosition.ZCoordinate = XCoordinate;
                    break;
                case 'z':
                    iecPosition.ZCoordinate = -XCoordinate;
                    break;
            }

            // Letters 1 and 2 follow the same pattern for stored Y and Z. Validation allows no
            // repeated axis, so no switch overwrites a slot that an earlier switch wrote.
            switch (CoordinateSystem[1])
            {
                case 'x':
                    iecPosition.XCoordinate = -YCoordinate;
                    break;
                case 'X':
                    iecPosition.XCoordinate = +YCoordinate;
                    break;
                case 'y':
                    iecPosition.YCoordinate = -YCoordinate;
                    break;
                case 'Z':
                    iecPosition.ZCoordinate = YCoordinate;
                    break;
                case 'z':
                    iecPosition.ZCoordinate = -YCoordinate;
                    break;
            }

            switch (CoordinateSystem[2])
            {
                case 'x':
                    iecPosition.XCoordinate = -ZCoordinate;
                    break;
                case 'X':
                    iecPosition.XCoordinate = +ZCoordinate;
                    break;
                case 'y':
                    iecPosition.YCoordinate = -ZCoordinate;
                    break;
                case 'Y':
                    iecPosition.YCoordinate = +ZCoordinate;
                    break;
                case 'z':
                    iecPosition.ZCoordinate = -ZCoordinate;
                    break;
            }

            return iecPosition;
        }

        /// <summary>
        /// Inverse of ToIec61217: each destination letter says which reference coordinate, possibly
        /// negated, becomes that destination coordinate. From reference (2,1,3), "YXZ" gives X = 1
        /// and Y = 2, so (1,2,3), which undoes the example above. The point must already be in the
        /// reference convention, and Transform makes sure of that before calling.
        /// </summary>
        private Position FromIec61217(string destCoordinateSystem)
        {
            if(!ValidateAsACoordinateSystem(destCoordinateSystem))
                throw new NotImplementedException();

            var position = new Position(this)
            {
                CoordinateSystem = destCoordinateSystem
            };
            switch (destCoordinateSystem[0])
            {
                case 'x':
                    position.XCoordinate = -XCoordinate;
                    break;
                case 'Y':
                    position.XCoordinate = +YCoordinate;
                    break;
                case 'y':
                    position.XCoordinate = -YCoordinate;
                    break;
                case 'Z':
                    position.XCoordinate = +ZCoordinate;
                    break;
                case 'z':
                    position.XCoordinate = -ZCoordinate;
                    break;
            }

            switch (destCoordinateSystem[1])
            {
                case 'x':
                    position.YCoordinate = -XCoordinate;
                    break;
                case 'X':
                    position.YCoordinate = +XCoordinate;
                    break;
                case 'y':
                    position.YCoordinate = -YCoordinate;
                    break;
                case 'Z':
                    position.YCoordinate = +ZCoordinate;
                    break;
                case 'z':
                    position.YCoordinate = -ZCoordinate;
                    break;
            }

            switch (destCoordinateSystem[2])
            {
                case 'x':
                    position.ZCoordinate = -XCoordinate;
                    break;
                case 'X':
                    position.ZCoordinate = +XCoordinate;
                    break;
                case 'y':
                    position.ZCoordinate = -YCoordinate;
                    break;
                case 'Y':
                    position.ZCoordinate = +YCoordinate;
                    break;
                case 'z':
                    position.ZCoordinate = -ZCoordinate;
                    break;
            }

            return position;
        }
    }
}
