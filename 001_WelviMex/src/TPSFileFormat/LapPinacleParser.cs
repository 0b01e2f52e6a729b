/*
 * Reads a line-oriented text file into an RtPlan with one patient and one field holding every
 * position. The first five lines are fixed: patient id, name, birth date, plan date-time and
 * comment. Every following line with three comma-separated numbers becomes one Position in the
 * source's Referentiel.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using ZalvariaUtil;
using WelviMex.BObjects;
using System.Globalization;


namespace WelviMex.TPSFileFormat
{
	class LapPinacleParser : ITpsFileParser
    {
        static readonly log4net.ILog log = log4net.LogManager.GetLogger(typeof(LapPinacleParser));

        public RtPlan Parse(byte[] fileContent, TPS.TpsSourceDefinition source)
        {
            Field champ = new Field();
            champ.Positions = new List<Position>();
            RtPlan unPlan = new RtPlan();
            unPlan.FieldsList = new List<Field>();
            unPlan.FieldsList.Add(champ);
            Patient unPatient = new Patient("", "", "");
            unPlan.PlanPatient = unPatient;
            // A DateFormat starting with 'M', in either case, selects US month-first parsing,
            // otherwise day-first French.
            CultureInfo ci = CultureInfo.CreateSpecificCulture(source.DateFormat.ToUpper().StartsWith("M") ? "en-US" : "fr-FR");
            using (StreamReader streamReader = new StreamReader(new MemoryStream(fileContent), Encoding.UTF8))
            {
                // Header lines must exist: a missing one makes ReadLine return null and Trim
                // throw.
                unPlan.PlanPatient.TpsId = Tools.Cleaner(streamReader.ReadLine().Trim());

                string coupled = streamReader.ReadLine().Trim();
                // The first ',' or '^' splits surname from first name: "A^B" gives "A" and "B".
                // Without one, the whole line is the surname.
                int commaIndex = coupled.IndexOfAny(",^".ToCharArray());
                if (commaIndex != -1)
                {
                    unPlan.PlanPatient.Name = coupled.Substring(0, commaIndex).Trim();
                    unPlan.PlanPatient.FirstName = coupled.Substring(commaIndex + 1).Trim(' ', ',', '^');
                }
                else
                {
                    unPlan.PlanPatient.Name = coupled.Trim();
                    unPlan.PlanPatient.FirstName = "";
                }

                CultureInfo culture = new CultureInfo(CultureInfo.InvariantCulture.LCID);
                // Two-digit years map into the hundred years ending at the current year, so a
                // birth year never lies in the future.
                culture.Calendar.TwoDigitYearMax = DateTime.Now.Year;

                string dateNaissance= streamReader.ReadLine();
                // The compact MMddyy form is tried first, then the culture's free format; a null
                // or unreadable value leaves DateOfBirth null.
                if (DateTime.TryParseExact(dateNaissance, "MMddyy", culture, DateTimeStyles.None, out DateTime dateValue) ||
                    DateTime.TryParse(dateNaissance, ci, DateTimeStyles.None, out dateValue))
                {
                    unPatient.DateOfBirth = dateValue;
                }
                else
                {
                    unPatient.DateOfBirth = null;
                }

                string dateHeure= streamReader.ReadLine().Trim();
                if (DateTime.TryParseExact(dateHeure, "MMddyyHHmmss",culture,DateTimeStyles.None,out DateTime dateTimeValue) ||
                    DateTime.TryParse(dateHeure, ci, DateTimeStyles.None, out dateTimeValue))
                {
                    unPlan.PlanDate = dateTimeValue;
                }
                else
                {
                    // An unreadable plan date falls back to the current time.
                    unPlan.PlanDate = DateTime.Now;
                }

                string commentaire= streamReader.ReadLine();
                unPlan.Comment = Tools.Cleaner(commentaire);

                // The do-while reads at least one line even when the header consumed the whole
                // stream; a null line becomes empty and is ignored.
                do
                {
                    string line = streamReader.ReadLine() ?? string.Empty;
                    string[] tabTxt = line.Split(",".ToCharArray());
                    // Lines without exactly three comma-separated parts are skipped; "1.5,-2,3e1"
                    // gives 1.5, -2 and 30.
                    if (tabTxt.Length == 3)
                    {
                        double[] tabDouble = new double[3];
                        for (int i = 0; i < 3; ++i)
                        {
                            if (Double.TryParse(tabTxt[i], NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out double val))
                            {
                                tabDouble[i] = val;
                            }
                            else
                            {
                                // An unreadable coordinate stays 0 while the position is still
                                // added.
                                log.WarnFormat("Unable to read position: {0}", line);
                            }
                        }
                        Position unePosition = new Position();
                        unePosition.XCoordinate = tabDouble[0];
                        unePosition.YCoordinate = tabDouble[1];
                        unePosition.ZCoordinate = tabDouble[2];
                        unePosition.CoordinateSystem = source.Referentiel;
                        unePosition.Comment = string.Empty;
                        champ.Positions.Add(unePosition);
                    }
                } while (!streamReader.EndOfStream);
            }

            return unPlan;
        }
    }
}
