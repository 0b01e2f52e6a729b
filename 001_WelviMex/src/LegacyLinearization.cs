/*
 * Fits, evaluates, stores and loads a polynomial correction for one head's axis.
 * CalculCoefficientsPoly fits the coefficients by least squares, Record saves them to a file keyed
 * by rail address, and Chargement reloads them, falling back on an older file keyed by head type.
 * DirectLinearization evaluates the polynomial and InverseLinearization inverts it by bisection.
 * Both pass values through unchanged while the first three coefficients are zero, which is the
 * state that Reset and every loading error leave.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WelviMex.Services;
using System.IO;
using System.Globalization;
using MathNet.Numerics.LinearAlgebra;
using WelviMex.Hardware;
using log4net;

namespace WelviMex
{
    public class LegacyLinearization : ILinearization
    {
        private const string ETAL_FILE_TEMPLATE = "AxisCalib_{0}.cfg";
        /// <summary>
        /// Older file name, keyed by head type instead of rail address and read only by
        /// Chargement_Legacy.
        /// </summary>
        private const string ETAL_FILE_TEMPLATE_LEGACY = "Etalonnage_{0}.cfg";
        private static readonly ILog log = LogManager.GetLogger(typeof(LegacyLinearization));

        /// <summary>
        /// Coefficients in ascending power order, Poly[i] multiplying x to the power i; the length
        /// is the configured order plus one, never changes, and loaded files must match it.
        /// </summary>
        private double[] Poly { get; set; } = Enumerable.Repeat(0.0, GlobalConfiguration.Instance.OrderAxisCalibPoly + 1).ToArray();

        private readonly ILaserHead _head;

        public LegacyLinearization(ILaserHead head)
        {
            _head = head;
        }

        public int NodeNumbers => Poly.Length;

        public double DirectLinearization(double x)
        {
            if (Poly != null)
            {
                // Three zero leading coefficients mean no calibration, so x is returned as is;
                // reading three entries needs an order of at least two.
                if (Poly[0] != 0 || Poly[1] != 0 || Poly[2] != 0)
                {
                    // Horner's scheme. Example with Poly {1, 2, 3} and x = 2: res starts at 3,
                    // then 3*2+2 = 8, then 8*2+1 = 17, which equals 1 + 2*2 + 3*4.
                    double res = Poly[Poly.Length - 1];
                    for (int i = Poly.Length - 2; i >= 0; i--)
                    {
                        res = res * x + Poly[i];
                    }
                    return res;
                }
            }
            return x;
        }

        public double InverseLinearization(double y)
        {
            if (Poly != null)
            {
                if (Poly[0] != 0 || Poly[1] != 0 || Poly[2] != 0)
                {
                    // Bisection over the range given by the head's step limits; it relies on
                    // DirectLinearization increasing there, and accepts a midpoint whose image is
                    // within 0.01 of y.
                    double xMin = 2 * _head.XStepsMin / _head.XScale;
                    double xMax = 2 * _head.XStepsMax / _head.XScale;
                    double limitForErrorValue = 0.01;

                    while (xMin < xMax)
                    {
                        double midPoint = ((xMin + xMax) / 2);
                        // Stops once the interval is too narrow in double precision for a midpoint
                        // to fall strictly inside it.
                        if (midPoint <= xMin || midPoint >= xMax)
                        {
                            break;
                        }
                        double dif = y - DirectLinearization(midPoint);
                        if (dif > limitForErrorValue)
                        {
                            xMin = midPoint;
                        }
                        else if (dif < -limitForErrorValue)
                        {
                            xMax = midPoint;
                        }
                        else
                        {
                            return midPoint;
                        }
                    }
                    // Sentinel returned when no midpoint came within tolerance, for example when y
                    // lies outside the polynomial's range over the interval.
                    return -99999;
                }
            }
            return y;
        }

        public void Record()
        {
            // A failed backup is only logged; the new coefficients are written anyway.
            var fileName = string.Format(ETAL_FILE_TEMPLATE, _head.RailAdr);
            var fullPath = Path.Combine(ServiceFactory.Instance.GetConfigurationService().ConfigFilePath, fileName);
            if (File.Exists(fullPath))
            {
                try
                {
                    ZalvariaUtil.Tools.BackupFile(ServiceFactory.Instance.GetConfigurationService().ConfigFilePath, fileName);
                }
                catch (Exception ex)
                {
                    log.ErrorFormat("Probleme lors du backup du fichier étalonnage {0} : {1}", fileName, ex.Message);
                }
            }
            // Gives "Coeffs;c0;c1;..." with invariant-culture numbers, the layout both loaders
            // check.
            var stringToWrite = Poly.Aggregate("Coeffs", (current, t) => current + ";" + t.ToString(CultureInfo.InvariantCulture));
            File.WriteAllText(fullPath, stringToWrite);
        }

        public void RecordLog(bool isVal, double[,] resultats, int nbpts, double offsetOrigineEtalon, double offsetCodeurOrigineEtalon, bool manu)
        {
            TextWriter logWriter;
            // The writer opens before the try, so a failure to create the file escapes without the
            // localized wrapping below.
            logWriter = new StreamWriter("log/" + string.Format(isVal ? "Validation-{0}-{1}.csv" : "Etalonnage-{0}-{1}.csv", _head.TypeTete, DateTime.Now.ToString("yyyyMMddHHmm")));
            try
            {
                if (!manu)
                {
                    logWriter.WriteLine($"Offset moteur etalon origine ; {offsetOrigineEtalon} ");
                    logWriter.WriteLine($"Offset codeur origine etalon ;{offsetCodeurOrigineEtalon} ");
                }
                logWriter.Write("Coeffs polynome");
                for (var i = 0; i < Poly.Length; i++)
                {
                    // Unlike Record, coefficients here use the current culture's number format.
                    logWriter.Write(";{0}", Poly[i]);
                }
                logWriter.Write(logWriter.NewLine);
                logWriter.WriteLine(string.Empty);
                logWriter.WriteLine("EtCodeur;EtMoteur;TeteCodeur;Consigne;;");
                for (var i = 0; i < nbpts; i++)
                {
                    // Manual runs log columns 3 and 5, the pair used for fitting; automatic runs
                    // log columns 0, 1, 2 and 4, all with two decimals.
                    var line = manu ? $"{resultats[i, 3]:F2};{resultats[i, 5]:F2};" : $"{resultats[i, 0]:F2};{resultats[i, 1]:F2};{resultats[i, 2]:F2};{resultats[i, 4]:F2};";
                    logWriter.WriteLine(line);
                }
            }
            catch (Exception e)
            {
                // Write errors become a plain Exception prefixed with the localized message; the
                // finally block still closes the file.
                throw new System.Exception(Properties.Messages.Exception_ErrOuvFicEta + e.Message);
            }
            finally
            {
                logWriter?.Dispose();
            }
        }

        public void Reset()
        {
            Array.Clear(Poly, 0, Poly.Length);
        }

        public void CalculCoefficientsPoly(double[,] resultats)
        {
            // Every row is used, with column 3 as input and column 5 as measured output.
            IList<double> xList = new List<double>();
            IList<double> yList = new List<double>();
            var nbpts = resultats.GetLength(0);
            for (var i = 0; i < nbpts; ++i)
            {
                xList.Add(resultats[i, 3]);
                yList.Add(resultats[i, 5]);
            }
            Poly = Regression(xList.ToArray(), yList.ToArray(), Poly.Length - 1);
        }

        private double[] Regression(double[] xdata, double[] ydata, int wantedDegree)
        {
            int dataLength = xdata.Length;
            // Caps the degree at points minus one so unknowns never outnumber points. Example: 3
            // points with wanted degree 5 fit degree 2, and resComplete pads the three missing
            // coefficients with zeros.
            int degree = Math.Min(wantedDegree, dataLength - 1);
            double[] res = new double[degree + 1];



            var ydataMatrix = Matrix<double>.Build.Dense(dataLength, 1, ydata);
            var arrayDataMatrix = Matrix<double>.Build.Dense(dataLength, degree + 1);

            // Design matrix: column 0 is all ones for the constant term, and column k holds x to
            // the power k.
            arrayDataMatrix.SetColumn(0, FilledArray(dataLength, 1.0));

            for (int i = 0; i < degree; i++)
            {
                arrayDataMatrix.SetColumn(i + 1, RaisePower(xdata, i + 1));
            }

            // Least squares via the normal equations, (A^T A)^-1 A^T y, read back as degree+1
            // coefficients.
            res = ((arrayDataMatrix.Transpose() * arrayDataMatrix).Inverse()
                .Multiply(arrayDataMatrix.Transpose() * ydataMatrix)).Column(0).ToArray();

            var resComplete = new double[wantedDegree + 1];
            Array.Copy(res, resComplete, res.Length);
            return resComplete;
        }

        private static double[] FilledArray(int length, double value)
        {
            double[] toReturn = new double[length];
            for (int i = 0; i < length; i++)
            {
                toReturn[i] = value;
            }
            return toReturn;
        }

        private static double[] RaisePower(double[] data, int power)
        {
            double[] toReturn = new double[data.GetLength(0)];
            for (int i = 0; i < data.GetLength(0); i++)
            {
                toReturn[i] = Math.Pow(data[i], power);
            }
            return toReturn;
        }

        /// <summary>
        /// Logs, returns the axis to identity by zeroing every coefficient, then shows a modal
        /// message naming the file.
        /// </summary>
        private void LoadingError(string filename, string msg)
        {
            log.ErrorFormat("Impossible to read the linearization file {0} : {1}", filename, msg);
            Reset();
            MessageBox.Show(string.Format(Properties.Messages.AxisCalibFileCorrupted, filename));

        }

        private void Chargement_Legacy()
        {
            var fullPath = Path.Combine(ServiceFactory.Instance.GetConfigurationService().ConfigFilePath, string.Format(ETAL_FILE_TEMPLATE_LEGACY, _head.TypeTete));
            if (File.Exists(fullPath))
            {
                // An empty file is taken as a corrupted one; a read error throws here, outside the
                // try.
                var firstLine = File.ReadLines(fullPath).FirstOrDefault() ?? string.Empty;
                var parts = firstLine.Split(';');
                // The first field must be Coeffs and the field count must be the coefficient count
                // plus one.
                if ((parts[0] != "Coeffs") || (parts.Length != Poly.Length + 1))
                {
                    LoadingError(fullPath, string.Empty);
                    return;
                }
                log.InfoFormat("Loading *legacy* linearization file : {0}", fullPath);
                try
                {
                    for (var i = 0; i < Poly.Length; i++)
                    {
                        // Values containing a comma parse with French culture, others with
                        // invariant culture; legacy values are then scaled by XScale to the power
                        // i-1, so c0 is divided by XScale, c1 is kept and c2 is multiplied by it.
                        Poly[i] = Convert.ToDouble(parts[i + 1], parts[i + 1].Contains(',') ? CultureInfo.GetCultureInfo("FR-fr") : CultureInfo.InvariantCulture) * Math.Pow(_head.XScale, i - 1);
                    }
                }
                catch (FormatException ex)
                {
                    // A bad value midway leaves no partial set, since LoadingError zeroes all
                    // coefficients.
                    LoadingError(fullPath, ex.Message);
                }
                catch (OverflowException ex)
                {
                    LoadingError(fullPath, ex.Message);
                }
            }
        }

        public void Chargement()
        {
            // Without a saved file the head goes back to no linearization, not to an unsaved run.
            Reset();
            var fullPath = Path.Combine(ServiceFactory.Instance.GetConfigurationService().ConfigFilePath, string.Format(ETAL_FILE_TEMPLATE, _head.RailAdr));
            if (File.Exists(fullPath))
            {
                var firstLine = File.ReadLines(fullPath).FirstOrDefault() ?? string.Empty;
                var parts = firstLine.Split(';');
                if ((parts[0] != "Coeffs") || (parts.Length != Poly.Length + 1))
                {
                    LoadingError(fullPath, string.Empty);
                    return;
                }
                log.InfoFormat("Loading linearization file : {0}", fullPath);
                try
                {
                    for (var i = 0; i < Poly.Length; i++)
                    {
                        // Same parsing as the legacy loader, without the XScale rescaling.
                        Poly[i] = Convert.ToDouble(parts[i + 1], parts[i + 1].Contains(',') ? CultureInfo.GetCultureInfo("FR-fr") : CultureInfo.InvariantCulture);
                    }
                }
                catch (FormatException ex)
                {
                    LoadingError(fullPath, ex.Message);
                }
                catch (OverflowException ex)
                {
                    LoadingError(fullPath, ex.Message);
                }
            }
            else if (GlobalConfiguration.Instance.OrderAxisCalibPoly == 5) // backward compatibility
            {
                // Tried only when the current file is missing and the order is 5.
                Chargement_Legacy();
            }
        }
    }
}
