/*
 * Reads a text file into an RtPlan with one patient and one field holding a single position. It
 * checks a marker line, then reads name, patient id, plan date, field id and one measure line in
 * fixed order. Any failure, including missing lines, is rethrown as TpsException carrying only the
 * message.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using ZalvariaUtil;
using WelviMex.BObjects;
using System.Globalization;
using Microsoft.Win32;

namespace WelviMex.TPSFileFormat
{
	class LapSyngoRTParser: ITpsFileParser
    {
        static readonly log4net.ILog log = log4net.LogManager.GetLogger(typeof(LapSyngoRTParser));
        const string IDENTIFIANT_FICHIER_SYNGORT = "!DTPS";
        public RtPlan Parse(byte[] fileContent, TPS.TpsSourceDefinition source)
        {
            Field unChamp = new Field();
            unChamp.Positions = new List<Position>();
            unChamp.Comment = string.Empty;

            RtPlan unPlan = new RtPlan();
            unPlan.FieldsList = new List<Field>();
            unPlan.FieldsList.Add(unChamp);
            Patient unPatient= new Patient("", "", "");
            unPlan.PlanPatient = unPatient;
            unPlan.PlanDate = DateTime.Now;

            using (StreamReader streamReader = new StreamReader(new MemoryStream(fileContent), Encoding.UTF8))
            {
                try
                {
                    // A first line other than the marker rejects the file.
                    if (!streamReader.ReadLine().Trim().Equals(IDENTIFIANT_FICHIER_SYNGORT))
                        throw new TpsException("This file is not a DIACOR file");

                    //Champs Patient
                    string nomPrenom = streamReader.ReadLine().Trim();
 
                    unPatient.Name = nomPrenom;
                    // Only exactly two parts split surname from first name; otherwise the whole
                    // line stays as Name.
                    string[] tabNomPrenom = nomPrenom.Split(",^".ToCharArray());
                    if (tabNomPrenom.Length == 2)
                    {
                        unPatient.FirstName= tabNomPrenom[1].Trim();
                        unPatient.Name = tabNomPrenom[0].Trim();
                    }

                    string txtNumeroDossier = streamReader.ReadLine().Trim();
                    unPatient.TpsId = Tools.Cleaner(string.Format(CultureInfo.InvariantCulture, txtNumeroDossier));

                    //Champ du plan
                    unPlan.PlanDate = DateTime.TryParse(streamReader.ReadLine(), CultureInfo.CreateSpecificCulture(source.DateFormat.ToUpper().StartsWith("M") ? "en-US" : "fr-FR"), DateTimeStyles.None, out DateTime datePlan) ? datePlan : DateTime.Now;

                    // Ligne de la mesure
                    string nomChamp = streamReader.ReadLine().Trim();
                    unChamp.TpsId = nomChamp;
                    // Only this one measure line is read; later lines are ignored.
                    string line = streamReader.ReadLine().Trim();


                    Position unePosition = ConstruitPosition(line, unChamp);
                    unChamp.Positions.Add(unePosition);
                }
                catch (Exception e)
                {
                    throw new TpsException(e.Message);
                }
            }

            return unPlan;
        }

        /// <summary>
        /// Requires exactly five comma-separated parts: the first is the label used as comment, the
        /// next three are coordinates read with '.' as decimal separator, the fifth is not used.
        /// Any other count throws TpsException.
        /// </summary>
        private Position ConstruitPosition(string line, Field myChamps)
        {
            string[] tab = line.Split(",".ToCharArray());
            if (tab.Length == 5)
            {
                Position unePos = new Position("XYZ", Convert.ToDouble(tab[1], CultureInfo.GetCultureInfo("en")), Convert.ToDouble(tab[2], CultureInfo.GetCultureInfo("en")), Convert.ToDouble(tab[3], CultureInfo.GetCultureInfo("en")), tab[0]);
                unePos.Comment = tab[0];

                return unePos;
            }
            else
            {
                throw new TpsException("Unknown file format.");
            }
        }
    }
}
