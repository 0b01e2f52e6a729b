/*
 * Parses an INI-style treatment plan export into an RtPlan. Parse first splits the bytes into
 * bracketed sections. It then reads patient identity, plan date and comments from the PatientData
 * section, and turns each section whose key starts with FIELD into a Field holding its isocenter
 * and position entries. The source definition supplies the date format, which picks the parsing
 * culture, and the coordinate system stamped on every position.
 */
namespace WelviMex.TPSFileFormat;

using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using WelviMex.BObjects;
using WelviMex.TPS;
using ZalvariaUtil;
using log4net;


internal class LapVarianParser : ITpsFileParser
{
    /// <summary>
    /// The sections are read once and shared by both extraction passes; a malformed coordinate
    /// throws out of Parse, since neither pass catches it.
    /// </summary>
    public RtPlan Parse(byte[] fileContent, TpsSourceDefinition source)
    {
        var sections = LectureFichierIni(fileContent);
        var planPatient = ExtraireDonneesPatient(sections, source.DateFormat);

        planPatient.FieldsList = ExtraireDonneesPoints(sections, source.Referentiel);
        return planPatient;
    }
    
 /// <summary>
 /// Lines are trimmed and normalized to Unicode form KC, which folds compatibility characters such
 /// as full-width digits into plain ones. A failing line is logged and skipped, so a content line
 /// before any header hits a null section and is dropped that way.
 /// </summary>
 private IList<TpsSection> LectureFichierIni(byte[] contenuFichier)
{
    log.DebugFormat("LectureFichierIni: {0} bytes", contenuFichier.Length);
    var retour = new List<TpsSection>();
    using (StreamReader sr = new StreamReader(new MemoryStream(contenuFichier), Encoding.UTF8))
    {
        TpsSection section = null;
        while (!sr.EndOfStream)
        {
            try
            {
                var Line = sr.ReadLine().Trim().Normalize(NormalizationForm.FormKC);
                // Checking after the read tells whether this is the last line. A section joins the
                // result when the next header starts or at the last line; that line is appended
                // unless it is blank or a header, and a header there is dropped.
                if (!sr.EndOfStream)
                {
                    if (Line.IndexOf("[") > -1)
                    {
                        // new section
                        if (section != null)
                        {
                            retour.Add(section);
                        }

                        // The key drops the first and last characters, so "[Field 1]" becomes
                        // "Field 1".
                        section = new TpsSection() { Key = Line.Substring(1, Line.Length - 2).Trim() };
                        log.DebugFormat("Section: {0}", section.Key);
                    }
                    else // internal line of a section
                        if (Line != string.Empty)
                    {
                        section.Content.Add(Line);
                    }
                }
                else
                {
                    if (section != null)
                    {
                        if (sr.EndOfStream && Line.IndexOf("[") == -1)
                        {
                            if (Line != string.Empty)
                            {
                                section.Content.Add(Line);
                            }
                        }

                        retour.Add(section);
                    }
                }
            }
            catch (Exception ex)
            {
                log.Error(ex);
            }
        }
    }

    log.DebugFormat("{0} sections", retour.Count);
    return retour;
}

    
private RtPlan ExtraireDonneesPatient(IList<TpsSection> enregistrements, string dateTimeFormats)
{
    log.DebugFormat("ExtraireDonneesPatient");
    RtPlan plan = new RtPlan();
    
    // Patient linked to plan
    var patient = new Patient("", "", "");
    plan.PlanPatient = patient;
    
    // A format starting with M, in either case, picks en-US, otherwise fr-FR, so 03/04 reads month
    // first or day first. Two-digit years resolve to the latest year not after the current one, so
    // a birth year never lands in the future.
    CultureInfo culture = CultureInfo.CreateSpecificCulture(dateTimeFormats.ToUpper().StartsWith("M") ? "en-US" : "fr-FR");
    culture.Calendar.TwoDigitYearMax = DateTime.Now.Year;

    // The plan and its empty patient are returned even when no PATIENTDATA section exists.
    foreach (var item in enregistrements)
    {
        if (item.Key.ToUpper() == "PATIENTDATA")
        {
            foreach (var field in item.Content)
            {
                log.DebugFormat("PatientData section found");
                int posEgal = field.IndexOf("=");

                // Lines without '=' or starting with it are ignored; the value keeps any later '='
                // characters.
                if (posEgal > 0)
                {
                    var FieldName = field.Substring(0, posEgal).Trim().ToUpper();
                    var FieldValue = field.Substring(posEgal + 1).Trim();
                
                    switch (FieldName)
                    {
                        case "ID":
                            patient.TpsId = string.Format(CultureInfo.InvariantCulture, FieldValue).Cleaner();
                            break;
                        case "NAME":
                            // Lap Varian TPS format can be "Name, FirstName" or "FirstName Name"
                            int posSep = FieldValue.IndexOfAny(",^".ToCharArray());
                            if (posSep > -1)
                            {
                                // Name ^ FirstName
                                patient.Name = FieldValue.Substring(0, posSep).Trim();
                                patient.FirstName = FieldValue.Substring(posSep + 1).Trim(" ,^".ToCharArray());
                            }
                            else
                            {
                                patient.Name = FieldValue;
                                patient.FirstName = string.Empty;
                            }

                            break;
                        case "BIRTHDAY":
                            // An unreadable birthday leaves the date null, while an unreadable
                            // plan date below falls back to the current time.
                            patient.DateOfBirth = DateTime.TryParse(FieldValue, culture, DateTimeStyles.None, out var d)
                                ? d
                                : null;
                            break;
                        case "PLANDATE":
                            plan.PlanDate = DateTime.TryParse(FieldValue, culture, DateTimeStyles.None, out d) ? d : DateTime.Now;
                            break;
                        case "COMMENT1":
                            plan.Comment = FieldValue.Cleaner();
                            break;
                        case "COMMENT2":
                            // COMMENT2 is appended on a new line only when non-empty; if it
                            // precedes COMMENT1 in the section, COMMENT1 then overwrites it.
                            var comment = FieldValue.Cleaner();

                            if (!String.IsNullOrEmpty(comment))
                            {
                                if (!String.IsNullOrEmpty(plan.Comment))
                                    plan.Comment += Environment.NewLine;
                                plan.Comment = plan.Comment + comment;
                            }
                            break;
                    }
                }
            }
        }
    }

    return plan;
}

/// <summary>
/// Builds one Field per section whose key starts with FIELD in any case, so a key such as FIELDS
/// also counts. ID sets the TPS id and copies the section key into Comment; positions keep their
/// file order.
/// </summary>
private IList<Field> ExtraireDonneesPoints(IList<TpsSection> enregistrements, string referentiel)
{
    log.DebugFormat("ExtraireDonneesPoints");
    IList<Field> generalList = new List<Field>();

    foreach (var item in enregistrements)
    {
        if (item.Key.ToUpper().StartsWith("FIELD"))
        {
            Field generalField = new Field();
            
            generalField.Positions = new List<Position>();
            foreach (var field in item.Content)
            {
                int posEgal = field.IndexOf("=");

                if (posEgal > 0)
                {
                    var parameterName = field.Substring(0, posEgal).Trim().ToUpper();
                    var parameterValue = field.Substring(posEgal + 1).Trim();

                    switch (parameterName)
                    {
                        case "ID":
                            generalField.TpsId = parameterValue.Cleaner();
                            generalField.Comment = item.Key;
                            break;
                   
                        case "ISOCENTER":
                            Position positionIso= ConstruitPosition(parameterValue, parameterName, referentiel);
                            generalField.Positions.Add(positionIso);
                            break;
                        
                        // Matches any key beginning with POSITION, such as POSITION1; ISOCENTER is
                        // taken by the case above.
                        case var _ when parameterName.StartsWith("POSITION"):
                            {
                                Position position = ConstruitPosition(parameterValue, parameterName, referentiel);
                                generalField.Positions.Add(position);
                                
                            }
                            break;
                    }
                }
            }
            
            log.DebugFormat("Field found: ID: {0}, {1} position(s)", generalField.Comment, generalField.Positions.Count);
            generalList.Add(generalField);
        }
    }

    log.DebugFormat("Fields found: {0}", generalList.Count);
    return generalList;
}

// Position feil is chanracterized by: "x.xx, y.y, z.z",index/Title" (optional)
private Position ConstruitPosition(string contenu, string type_position, string referentiel)
{
    // Numbers are read with invariant-style decimals, so a comma always separates fields. For
    // "1.5, 2, 3, P1" the title is "P1"; with five parts the title is the fifth part, and with
    // three parts there is none.
    var parts = contenu.Trim().Split(",".ToCharArray());
    // Fewer than three comma-separated parts throw IndexOutOfRangeException, and more than five
    // take the fourth part as the title. Parsing uses the English culture, so '.' is the decimal
    // point.
    Position laserTargetPoint = new Position()
    {
        CoordinateSystem = referentiel,
        XCoordinate = Convert.ToDouble(parts[0].Trim(), CultureInfo.GetCultureInfo("en")),
        YCoordinate = Convert.ToDouble(parts[1].Trim(), CultureInfo.GetCultureInfo("en")),
        ZCoordinate = Convert.ToDouble(parts[2].Trim(), CultureInfo.GetCultureInfo("en")),
        Comment = parts.Length ==5 ? parts[4].Trim().Cleaner() : parts.Length == 3 ? string.Empty : parts[3].Trim().Cleaner()
    };

    // Sometimes, titles are comprissed between "" though they shouldn't be, so we do remove them
    if (laserTargetPoint.Comment.Contains("\""))
        laserTargetPoint.Comment = laserTargetPoint.Comment.Replace("\"", string.Empty).Cleaner();
    
    return laserTargetPoint;
}

/// <summary>
/// One logger shared by every instance and used by all the parsing steps.
/// </summary>
static readonly ILog log = LogManager.GetLogger(typeof(LapVarianParser));
}
