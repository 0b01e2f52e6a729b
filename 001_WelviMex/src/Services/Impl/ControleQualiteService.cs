/*
 * Builds the two quality-control PDF reports and keeps a per-day CSV log of movements.
 * addMovementQALog appends one semicolon-separated line per movement to the day's file.
 * GetHistoriqueOfDay reads that file back as split rows. GenererRapportHistoriqueDeplacement turns
 * those rows, through GetHistoRow, into a three-column table. GenererRapportCalibration puts each
 * laser head's earlier and current red/green calibration side by side. Both reports share the logo
 * helper, the current user and the archive service, and ArchivageService must be set before either
 * report is built.
 */
using WelviMex.BObjects;
using WelviMex.Hardware;
using WelviMex.Properties;
using iTextSharp.text;
using iTextSharp.text.pdf;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Font = iTextSharp.text.Font;
using Image = iTextSharp.text.Image;
using Rectangle = iTextSharp.text.Rectangle;

namespace WelviMex.Services.Impl
{
    /// <summary>
    /// Holds the shared state for all reports: the archive service, the current user, and the
    /// isocentre distance captured when the instance is created.
    /// </summary>
    internal class ControleQualiteService : IControleQualiteService
    {
        #region Attributes

/// <summary>
/// Used for the report directories. The CSV log paths get their own archive service from
/// ServiceFactory, so logging works even when this is unset.
/// </summary>
private IArchivageService archivageService;

internal IArchivageService ArchivageService
{
    get { return archivageService; }
    set { archivageService = value; }
}

/// <summary>
/// Read only by the calibration report, which dereferences it for the signature line, so it must be
/// non-null before that report is built.
/// </summary>
private SystemUser _systemUserCourant;

public SystemUser SystemUserCourant
{
    get { return _systemUserCourant; }
    set { _systemUserCourant = value; }
}

private static readonly log4net.ILog log = log4net.LogManager.GetLogger(typeof(ControleQualiteService));
/// <summary>
/// Extension of both PDF names. The CSV log builds its own "csv" extension separately.
/// </summary>
private const string EXTENSION = "pdf";

        #endregion

        /// <summary>
        /// Writes a calibration QC PDF comparing each laser head's previous red and green
        /// calibration with its current one, and returns the full file path. Unlike the movement
        /// report there is no try/finally, so an exception after the stream opens leaves the file
        /// partly written, though closed.
        /// </summary>
        public string GenererRapportCalibration(IHitSystem hitSystem, IDictionary<ILaserHead, IList<Calibration>> previousCalibrations, bool fSmart)
        {
            string result;
            // The name is built from the prefix, the archive type, the site, the hit version and a
            // timestamp down to the second, so calibrations made in different seconds get separate
            // files. Two in the same second overwrite each other, because of FileMode.Create.
            string pdfName = string.Format("ALCCQ_{0}{1}{2}_{3}.{4}",
                ArchiveType.Calibration,
                GlobalConfiguration.Instance.Site,
                GlobalConfiguration.Instance.HitVersion,
                System.DateTime.Now.ToString("yyyyMMdd_HH-mm-ss"),
                EXTENSION);

            // The directory is not created here, unlike the movement paths, so it must already
            // exist or the FileStream constructor throws.
            result = Path.Combine(archivageService.GetCQRep(ArchiveType.Calibration), pdfName);
            Font fonti = FontFactory.GetFont("Arial", 6, Font.ITALIC, BaseColor.DarkGray);
            Font fontParagraph = FontFactory.GetFont("Arial", 10);
            Font fontTitle = FontFactory.GetFont("Arial", 18, Font.BOLD, BaseColor.Black);
            Font fontaxeGreen = FontFactory.GetFont("Arial", 10, Font.BOLD, BaseColor.Green);
            Font fontaxeRed = FontFactory.GetFont("Arial", 10, Font.BOLD, BaseColor.Red);

            // The Document uses the library's default page size until SetPageSize is called.
            Document doc = new Document();
            // The stream is closed when the method leaves, even by an exception.
            using var pdfStream = new FileStream(result, FileMode.Create);
            // Binds the writer to the stream. Open must come after this, or the document has
            // nowhere to write.
            PdfWriter.GetInstance(doc, pdfStream);
            doc.Open();
            doc.AddAuthor("Example Medical");
            doc.AddCreationDate();
            doc.AddCreator("CLAS-CC");
            doc.AddTitle(Messages.CQ_Titre);
            doc.SetPageSize(PageSize.A4);

            // Scaled to fit 98 by 32 points, which keeps the aspect ratio. TEXTWRAP lets the title
            // flow beside the logo, 10 points from it.
            Image logo = LogoImage();
            logo.ScaleToFit(98f, 32f);
            logo.Alignment = Image.TEXTWRAP;
            logo.IndentationRight = 10f;

            Paragraph title = new Paragraph(Messages.CQ_Titre, fontTitle);
            title.Alignment = Element.ALIGN_JUSTIFIED;

            doc.Add(Chunk.Newline);
            doc.Add(logo);
            doc.Add(title);
            doc.Add(Chunk.Newline);
            doc.Add(Chunk.Newline);

            Paragraph pCenter = new Paragraph();
            pCenter.Add(new Phrase(Messages.CQ_ApplicationVersion + "   " + ZalvariaUtil.Tools.GetApplicationVersionStr(), fontParagraph));
            pCenter.Add(Chunk.Newline);
            pCenter.Add(new Phrase(string.Format(Messages.CQ_Centre, GlobalConfiguration.Instance.Site + "/" + GlobalConfiguration.Instance.HitVersion), fontParagraph));
            pCenter.Add(Chunk.Newline);
            pCenter.Add(new Phrase(string.Format(Messages.CQ_Norme, hitSystem.CoordinateSystem), fontParagraph));
            pCenter.Add(Chunk.Newline);
            pCenter.Add(new Phrase(string.Format(Messages.CQ_Date, System.DateTime.Now.ToString("G", System.Globalization.CultureInfo.CurrentCulture)), fontParagraph));
            pCenter.Add(Chunk.Newline);
            pCenter.Alignment = Element.ALIGN_RIGHT;

            doc.Add(pCenter);

            // The wording depends on fSmart and is followed by the current user's Nom and Prenom.
            Paragraph pSignatureUtilisateur = new Paragraph();
            pSignatureUtilisateur.Add(new Phrase(
               (fSmart ? Messages.CQ_CalibrationSmartBy : Messages.CQ_CalibrationManualBy) + "   " + _systemUserCourant.Nom + " " + _systemUserCourant.Prenom, fontParagraph));

            doc.Add(pSignatureUtilisateur);
            doc.Add(Chunk.Newline);
            doc.Add(Chunk.Newline);

            // Three columns: head type, previous calibration, new calibration. DefaultCell
            // settings only affect cells added from text or phrases, so each PdfPCell below sets
            // its own border and alignment.
            PdfPTable tableauResultatCalibration = new PdfPTable(3);
            tableauResultatCalibration.WidthPercentage = 100.0f;
            tableauResultatCalibration.DefaultCell.BorderColor = BaseColor.LightGray;
            tableauResultatCalibration.DefaultCell.BorderWidth = 0.0f;
            tableauResultatCalibration.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;
            tableauResultatCalibration.DefaultCell.VerticalAlignment = Element.ALIGN_MIDDLE;
            tableauResultatCalibration.HorizontalAlignment = Element.ALIGN_CENTER;

            // The header row is a blank corner cell, then the "old" and "new" captions, each with
            // its border removed explicitly.
            PdfPCell cellEntete = new PdfPCell(new Phrase(string.Empty, fontParagraph));
            cellEntete.BorderWidth = 0.0f;
            cellEntete.HorizontalAlignment = Element.ALIGN_CENTER;
            cellEntete.VerticalAlignment = Element.ALIGN_MIDDLE;
            tableauResultatCalibration.AddCell(cellEntete);

            PdfPCell cellPreviousRecord = new PdfPCell(new Phrase(Messages.CQ_OldCal, fontParagraph));
            cellPreviousRecord.BorderWidth = 0.0f;
            cellPreviousRecord.HorizontalAlignment = Element.ALIGN_CENTER;
            cellPreviousRecord.VerticalAlignment = Element.ALIGN_MIDDLE;
            tableauResultatCalibration.AddCell(cellPreviousRecord);

            PdfPCell cellNewRecord = new PdfPCell(new Phrase(Messages.CQ_NewCal, fontParagraph));
            cellNewRecord.BorderWidth = 0.0f;
            cellNewRecord.HorizontalAlignment = Element.ALIGN_CENTER;
            cellNewRecord.VerticalAlignment = Element.ALIGN_MIDDLE;
            tableauResultatCalibration.AddCell(cellNewRecord);

            // Adds one row of three cells per head in TetesMap, in the dictionary's order. An
            // empty map gives a table with only the header row.
            foreach (ILaserHead laserHead in hitSystem.TetesMap.Values)
            {
                PdfPCell cellType = new PdfPCell(new Phrase(laserHead.TypeTete, fontParagraph));
                cellType.HorizontalAlignment = Element.ALIGN_CENTER;
                cellType.VerticalAlignment = Element.ALIGN_MIDDLE;
                tableauResultatCalibration.AddCell(cellType);

                // The nested cell is built without a phrase and keeps PdfPCell's default border,
                // so each head's data is framed.
                PdfPCell cellPrevious = new PdfPCell();
                // A 4-by-3 grid: a caption row (blank, Rail, Tilt, Rotation), then the red row and
                // the green row. The X value is shown under the Rail caption.
                PdfPTable previousTable = new PdfPTable(4);
                previousTable.WidthPercentage = 100.0f;
                previousTable.DefaultCell.BorderWidth = 0.0f;
                previousTable.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;
                previousTable.AddCell(string.Empty);
                previousTable.AddCell(new Phrase(Messages.EnumMot_Rail, fonti));
                previousTable.AddCell(new Phrase(Messages.EnumMot_Tilt, fonti));
                previousTable.AddCell(new Phrase(Messages.EnumMot_Rotation, fonti));
                previousTable.AddCell(new Phrase(new Chunk(Messages.CouleurLaser_Rou, fontaxeRed)));
                // Index 0 is read as red and index 1 as green. Every head in TetesMap must be a
                // key with at least two entries, or the indexer throws KeyNotFoundException or
                // ArgumentOutOfRangeException.
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][0].X.ToString(), fontParagraph));
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][0].Tilt.ToString(), fontParagraph));
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][0].Rotation.ToString(), fontParagraph));
                previousTable.AddCell(new Phrase(new Chunk(Messages.CouleurLaser_Ver, fontaxeGreen)));
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][1].X.ToString(), fontParagraph));
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][1].Tilt.ToString(), fontParagraph));
                previousTable.AddCell(new Phrase(previousCalibrations[laserHead][1].Rotation.ToString(), fontParagraph));

                cellPrevious.AddElement(previousTable);
                tableauResultatCalibration.AddCell(cellPrevious);

                // Same layout as the previous grid, filled from the head's current RedCalibration
                // and GreenCalibration, so the two grids line up column for column.
                PdfPCell cellNew = new PdfPCell();
                PdfPTable newTable = new PdfPTable(4);
                newTable.WidthPercentage = 100.0f;
                newTable.DefaultCell.BorderWidth = 0.0f;
                newTable.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;
                newTable.AddCell(string.Empty);
                newTable.AddCell(new Phrase(Messages.EnumMot_Rail, fonti));
                newTable.AddCell(new Phrase(Messages.EnumMot_Tilt, fonti));
                newTable.AddCell(new Phrase(Messages.EnumMot_Rotation, fonti));
                newTable.AddCell(new Phrase(new Chunk(Messages.CouleurLaser_Rou, fontaxeRed)));
                newTable.AddCell(new Phrase(laserHead.RedCalibration.X.ToString(), fontParagraph));
                newTable.AddCell(new Phrase(laserHead.RedCalibration.Tilt.ToString(), fontParagraph));
                newTable.AddCell(new Phrase(laserHead.RedCalibration.Rotation.ToString(), fontParagraph));
                newTable.AddCell(new Phrase(new Chunk(Messages.CouleurLaser_Ver, fontaxeGreen)));
                newTable.AddCell(new Phrase(laserHead.GreenCalibration.X.ToString(), fontParagraph));
                newTable.AddCell(new Phrase(laserHead.GreenCalibration.Tilt.ToString(), fontParagraph));
                newTable.AddCell(new Phrase(laserHead.GreenCalibration.Rotation.ToString(), fontParagraph));

                cellNew.AddElement(newTable);
                tableauResultatCalibration.AddCell(cellNew);
            }

            doc.Add(tableauResultatCalibration);
            doc.Add(Chunk.Newline);
            doc.Add(Chunk.Newline);

            // isoDistance was read from GlobalConfiguration when this service was constructed, so
            // a later change to the configuration is not reflected here.
            Paragraph message = new Paragraph(string.Format(Messages.CQ_Message, this.isoDistance), fontParagraph)
            {
                Alignment = Element.ALIGN_JUSTIFIED
            };
            doc.Add(message);
            doc.Add(Chunk.Newline);

            Paragraph sign = new Paragraph(Messages.CQ_Sign, fontParagraph)
            {
                Alignment = Element.ALIGN_RIGHT,
                IndentationRight = 10f
            };
            doc.Add(sign);


            // Closing writes the document out. The using declaration then releases the stream when
            // the method returns.
            doc.Close();
            return result;
        }

        /// <summary>
        /// The logo of both reports, handed to iTextSharp as PNG bytes.
        /// </summary>
        private static Image LogoImage()
        {
            // Messages.Logo is saved as PNG into memory, and the raw bytes are given to
            // iTextSharp, which cannot take a System.Drawing image as it stands here.
            var logoPng = new MemoryStream();
            Messages.Logo.Save(logoPng, System.Drawing.Imaging.ImageFormat.Png);
            return Image.GetInstance(logoPng.ToArray());
        }

        /// <summary>
        /// One log file per calendar day: the prefix, the movement archive type, the site, the hit
        /// version and a day-first date with dashes. Every call on the same day yields the same
        /// name, which is what lets logging append and the report read back.
        /// </summary>
        private string QALogFileName(System.DateTime dt)
        {
            return string.Format("ALCACQ_{0}{1}{2}{3}_{4}.{5}",
                ArchiveType.Deplacement,
                GlobalConfiguration.Instance.Site,
                GlobalConfiguration.Instance.HitVersion, "",
                dt.ToString("dd-MM-yyyy"),
                "csv");
        }

        /// <summary>
        /// Formats with GlobalConfiguration's CoordinatesFormat in the current culture. With a
        /// format such as "F2", 1.5 becomes "1.50".
        /// </summary>
        private string GetFormattedValue(double value)
        {
            return value.ToString(GlobalConfiguration.Instance.CoordinatesFormat);
        }

        /// <summary>
        /// Appends one line per movement: patient id, timestamp, then the X/Y/Z values of the set
        /// position, the actual position and the laser origin, in that order.
        /// </summary>
        public void addMovementQALog(string patientid, Position posSet, Position posActual, Position laserOrg)
        {
            // The movement archive directory is created on first use, so logging the first
            // movement of a fresh install does not fail.
            string archnamedir = ServiceFactory.Instance.CreateArchivageService().GetCQRep(ArchiveType.Deplacement);
            if (!Directory.Exists(archnamedir))
            {
                Directory.CreateDirectory(archnamedir);
            }
            string filename = System.IO.Path.Combine(archnamedir, QALogFileName(System.DateTime.Now));
            // With true the writer appends, creating the file if it is absent. Earlier lines of
            // the day are kept, and disposal flushes the new line.
            using (StreamWriter writer = new StreamWriter(filename, true))
            {
                // Yields 11 fields, indexes 0 to 10. GetHistoRow relies on exactly that count. The
                // timestamp uses DateTime's default, culture-dependent ToString.
                string s = string.Format("{0};{1};{2};{3};{4};{5};{6};{7};{8};{9};{10}", patientid,
                   System.DateTime.Now,
                   GetFormattedValue(posSet.XCoordinate), GetFormattedValue(posSet.YCoordinate), GetFormattedValue(posSet.ZCoordinate),
                   GetFormattedValue(posActual.XCoordinate), GetFormattedValue(posActual.YCoordinate), GetFormattedValue(posActual.ZCoordinate),
                   GetFormattedValue(laserOrg.XCoordinate), GetFormattedValue(laserOrg.YCoordinate), GetFormattedValue(laserOrg.ZCoordinate));
                writer.WriteLine(s);
            }
        }

        /// <summary>
        /// Returns every line of the given day's log split on ';', in file order, with no parsing
        /// or validation of the fields.
        /// </summary>
        public List<string[]> GetHistoriqueOfDay(System.DateTime dt)
        {
            List<string[]> rows = new List<string[]>();

            string filename = System.IO.Path.Combine(ServiceFactory.Instance.CreateArchivageService().GetCQRep(ArchiveType.Deplacement), QALogFileName(dt));
            // If no movement was logged that day, the file is absent and StreamReader throws
            // FileNotFoundException to the caller.
            using (StreamReader reader = new StreamReader(filename))
            {
                string s; 
                while ((s = reader.ReadLine()) != null)
                {
                    // A field that itself contains ';', for example in a patient id, yields more
                    // than 11 parts. GetHistoRow then drops that row.
                    string[] row = s.Split(';');
                    rows.Add(row);
                }
            }

            return rows;
        }

        /// <summary>
        /// Initialized once, when the instance is constructed, from the configuration value of that
        /// moment.
        /// </summary>
        private string isoDistance = GlobalConfiguration.Instance.IsoDistance;

        /// <summary>
        /// Renders the current day's movement log as a PDF and returns its path. The file is
        /// written even when building it fails, because of the catch and finally below.
        /// </summary>
        public string GenererRapportHistoriqueDeplacement(IHitSystem hitSystem)
        {
            System.DateTime dt = System.DateTime.Now;
            // Only the day is in the name, so each report of the same day replaces the previous
            // one through FileMode.Create.
            string pdfName = string.Format("ALCCQ_{0}{1}{2}_{3}.{4}",
                ArchiveType.Deplacement,
                GlobalConfiguration.Instance.Site,
                GlobalConfiguration.Instance.HitVersion,
                dt.ToString("dd-MM-yyyy"),
                EXTENSION);
            string dir = archivageService.GetCQRep(ArchiveType.Deplacement);
            // Created here too, since this report may run before any movement has been logged.
            if (!Directory.Exists(dir))
            {
                Directory.CreateDirectory(dir);
            }
            string result = Path.Combine(dir, pdfName);

            Font fonti = FontFactory.GetFont("Arial", 6, Font.ITALIC, BaseColor.DarkGray);
            Font fontParagraph = FontFactory.GetFont("Arial", 10);
            Font fontTitle = FontFactory.GetFont("Arial", 18, Font.BOLD, BaseColor.Black);
            Font fontaxeGreen = FontFactory.GetFont("Arial", 10, Font.BOLD, BaseColor.Green);
            Font fontaxeRed = FontFactory.GetFont("Arial", 10, Font.BOLD, BaseColor.Red);

            Document doc = new Document();
            // Declared outside the try so that finally can dispose it even when the constructor or
            // a later step throws.
            FileStream pdfStream = null;
            try
            {
                // The assignment inside the call keeps the stream reference for the finally block.
                PdfWriter.GetInstance(doc, pdfStream = new FileStream(result, FileMode.Create));
                doc.Open();
                doc.AddAuthor("Example Medical");
                doc.AddCreationDate();
                doc.AddCreator("CLAS-CC");
                doc.AddTitle(Messages.CQ_Titre);
                doc.SetPageSize(PageSize.A4);

                Image logo = LogoImage();
                // Scaled to fit a 32 by 32 point box, smaller than the calibration report's 98 by
                // 32.
                logo.ScaleToFit(32f, 32f);
                logo.Alignment = Image.TEXTWRAP;
                logo.IndentationRight = 10f;

                Paragraph title = new Paragraph(Messages.CQ_Titre, fontTitle);
                title.Alignment = Element.ALIGN_JUSTIFIED;

                doc.Add(Chunk.Newline);
                doc.Add(logo);
                doc.Add(title);
                doc.Add(Chunk.Newline);
                doc.Add(Chunk.Newline);

                Paragraph pCenter = new Paragraph();
                pCenter.Add(new Phrase(string.Format(Messages.CQ_Centre, GlobalConfiguration.Instance.Site + "/" + GlobalConfiguration.Instance.HitVersion), fontParagraph));
                pCenter.Add(Chunk.Newline);
                pCenter.Add(new Phrase(string.Format(Messages.CQ_Norme, hitSystem.CoordinateSystem), fontParagraph));
                pCenter.Add(Chunk.Newline);
                pCenter.Add(new Phrase(string.Format(Messages.CQ_Date, System.DateTime.Now.ToString("G", System.Globalization.CultureInfo.CurrentCulture)), fontParagraph));
                pCenter.Add(Chunk.Newline);
                pCenter.Alignment = Element.ALIGN_RIGHT;

                doc.Add(pCenter);
                doc.Add(Chunk.Newline);
                doc.Add(Chunk.Newline);

                // Three columns: time and patient, requested position, obtained position. The
                // header takes two rows, the captions and then the sub-captions.
                PdfPTable tableauResultatCalibration = new PdfPTable(3);
                tableauResultatCalibration.WidthPercentage = 100.0f;
                tableauResultatCalibration.DefaultCell.BorderColor = BaseColor.LightGray;
                tableauResultatCalibration.DefaultCell.BorderWidth = 0.0f;
                tableauResultatCalibration.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;
                tableauResultatCalibration.DefaultCell.VerticalAlignment = Element.ALIGN_MIDDLE;
                tableauResultatCalibration.HorizontalAlignment = Element.ALIGN_CENTER;

                PdfPCell cellEntete = new PdfPCell(new Phrase(string.Empty, fontParagraph));
                cellEntete.BorderWidth = 0.0f;
                cellEntete.HorizontalAlignment = Element.ALIGN_CENTER;
                cellEntete.VerticalAlignment = Element.ALIGN_MIDDLE;
                tableauResultatCalibration.AddCell(cellEntete);

                PdfPCell cellPreviousRecord = new PdfPCell(new Phrase(Messages.CQ_deplacementDemande, fontParagraph));
                cellPreviousRecord.BorderWidth = 0.0f;
                cellPreviousRecord.BackgroundColor = new BaseColor(System.Drawing.Color.AliceBlue);
                cellPreviousRecord.HorizontalAlignment = Element.ALIGN_CENTER;
                cellPreviousRecord.VerticalAlignment = Element.ALIGN_MIDDLE;
                tableauResultatCalibration.AddCell(cellPreviousRecord);

                PdfPCell cellNewRecord = new PdfPCell(new Phrase(Messages.CQ_deplacementObtenu, fontParagraph));
                cellNewRecord.BorderWidth = 0.0f;
                cellNewRecord.BackgroundColor = new BaseColor(System.Drawing.Color.AliceBlue);
                cellNewRecord.HorizontalAlignment = Element.ALIGN_CENTER;
                cellNewRecord.VerticalAlignment = Element.ALIGN_MIDDLE;
                tableauResultatCalibration.AddCell(cellNewRecord);

                {
                    // The first sub-caption cell nests a two-column table labelled time and
                    // patient, matching the date and id table that GetHistoRow builds.
                    PdfPCell cellType = new PdfPCell(new Phrase(string.Empty, fontParagraph));
                    cellType.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellType.VerticalAlignment = Element.ALIGN_MIDDLE;
                    cellType.BackgroundColor = new BaseColor(System.Drawing.Color.AliceBlue);

                    PdfPTable previousTable = new PdfPTable(2);
                    previousTable.WidthPercentage = 100.0f;
                    previousTable.DefaultCell.BorderWidth = 0.0f;
                    previousTable.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;
                    
                    PdfPCell cellPrevious = new PdfPCell(new Phrase(Messages.CQ_time, fontParagraph));
                    cellPrevious.BorderWidth = 0.0f;
                    cellPrevious.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious.VerticalAlignment = Element.ALIGN_MIDDLE;
                    previousTable.AddCell(cellPrevious);

                    PdfPCell cellPrevious1 = new PdfPCell(new Phrase(Messages.CQ_patient, fontParagraph));
                    cellPrevious1.BorderWidth = 0.0f;
                    cellPrevious1.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious1.VerticalAlignment = Element.ALIGN_MIDDLE;
                    previousTable.AddCell(cellPrevious1);

                    cellType.AddElement(previousTable);
                    tableauResultatCalibration.AddCell(cellType);
                }

                {
                    // The requested-position sub-caption: X, Y and Z over the three values of each
                    // row's second table.
                    PdfPCell cellType = new PdfPCell(new Phrase(string.Empty, fontParagraph));
                    cellType.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellType.VerticalAlignment = Element.ALIGN_MIDDLE;
                    cellType.BackgroundColor = new BaseColor(System.Drawing.Color.AliceBlue);

                    PdfPTable newTable = new PdfPTable(3);
                    newTable.WidthPercentage = 100.0f;
                    newTable.DefaultCell.BorderWidth = 0.0f;
                    newTable.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

                    PdfPCell cellPrevious = new PdfPCell(new Phrase(Messages.CQ_Axe_x, fontParagraph));
                    cellPrevious.BorderWidth = 0.0f;
                    cellPrevious.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious);

                    PdfPCell cellPrevious1 = new PdfPCell(new Phrase(Messages.CQ_Axe_y, fontParagraph));
                    cellPrevious1.BorderWidth = 0.0f;
                    cellPrevious1.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious1.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious1);

                    PdfPCell cellPrevious2 = new PdfPCell(new Phrase(Messages.CQ_Axe_z, fontParagraph));
                    cellPrevious2.BorderWidth = 0.0f;
                    cellPrevious2.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious2.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious2);

                    cellType.AddElement(newTable);
                    tableauResultatCalibration.AddCell(cellType);
                }

                {
                    // The obtained-position sub-caption, laid out the same way over the third
                    // table.
                    PdfPCell cellType = new PdfPCell(new Phrase(string.Empty, fontParagraph));
                    cellType.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellType.VerticalAlignment = Element.ALIGN_MIDDLE;
                    cellType.BackgroundColor = new BaseColor(System.Drawing.Color.AliceBlue);

                    PdfPTable newTable = new PdfPTable(3);
                    newTable.WidthPercentage = 100.0f;
                    newTable.DefaultCell.BorderWidth = 0.0f;
                    newTable.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

                    PdfPCell cellPrevious = new PdfPCell(new Phrase(Messages.CQ_Axe_x, fontParagraph));
                    cellPrevious.BorderWidth = 0.0f;
                    cellPrevious.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious);

                    PdfPCell cellPrevious1 = new PdfPCell(new Phrase(Messages.CQ_Axe_y, fontParagraph));
                    cellPrevious1.BorderWidth = 0.0f;
                    cellPrevious1.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious1.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious1);

                    PdfPCell cellPrevious2 = new PdfPCell(new Phrase(Messages.CQ_Axe_z, fontParagraph));
                    cellPrevious2.BorderWidth = 0.0f;
                    cellPrevious2.HorizontalAlignment = Element.ALIGN_CENTER;
                    cellPrevious2.VerticalAlignment = Element.ALIGN_MIDDLE;
                    newTable.AddCell(cellPrevious2);

                    cellType.AddElement(newTable);
                    tableauResultatCalibration.AddCell(cellType);
                }

                // Reading the same day as the file name. A missing log throws here and falls into
                // the catch, so the PDF is left without the table.
                foreach (string[] row in GetHistoriqueOfDay(dt))
                {
                    // Adds the three tables of each valid row as the three cells of one outer row.
                    // An empty list adds nothing, so the columns stay aligned.
                    foreach (PdfPTable newTable in GetHistoRow(row, fonti))
                    {
                        tableauResultatCalibration.AddCell(newTable);
                        
                    }
                }

                doc.Add(tableauResultatCalibration);
            }
            catch (System.Exception)
            {
                // Any exception while building the report ends up here. The user sees a message
                // box, and the path is still returned even though the PDF may be incomplete.
                MessageBox.Show(Messages.Err_openpdf);
            }
            finally
            {
                // The Close call ends the document in iTextSharp but leaves the stream open, so it
                // is released here; otherwise a second report of the day can't open the file.
                doc.Close();
                pdfStream?.Dispose();
            }
            return result;
        }

        /// <summary>
        /// Turns one log row into the three nested tables of a report row. The laser-origin fields
        /// 8 to 10 are logged but not shown.
        /// </summary>
        private List<PdfPTable> GetHistoRow(string[] row, Font font)
        {
            List<PdfPTable> result = new List<PdfPTable>();

            // A row of any other length yields an empty list. This skips all of it rather than
            // adding a partial row, which would shift the outer table's cells.
            if (row.Length == 11)
            {
                PdfPTable resultDate = new PdfPTable(2);
                resultDate.WidthPercentage = 100.0f;
                resultDate.DefaultCell.BorderWidth = 0.0f;
                resultDate.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

                // Time first, then patient id, reversing the file order so the cells match the
                // caption order of time then patient.
                resultDate.AddCell(new Phrase(row[1], font));
                resultDate.AddCell(new Phrase(row[0], font));
                result.Add(resultDate);

                // Fields 2 to 4 are the requested X/Y/Z, and fields 5 to 7 below are the actual
                // X/Y/Z, as written by addMovementQALog.
                PdfPTable resultDemande = new PdfPTable(3);
                resultDemande.WidthPercentage = 100.0f;
                resultDemande.DefaultCell.BorderWidth = 0.0f;
                resultDemande.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

                resultDemande.AddCell(new Phrase(row[2], font));
                resultDemande.AddCell(new Phrase(row[3], font));
                resultDemande.AddCell(new Phrase(row[4], font));
                result.Add(resultDemande);

                PdfPTable resultObtenu = new PdfPTable(3);
                resultObtenu.WidthPercentage = 100.0f;
                resultObtenu.DefaultCell.BorderWidth = 0.0f;
                resultObtenu.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

                resultObtenu.AddCell(new Phrase(row[5], font));
                resultObtenu.AddCell(new Phrase(row[6], font));
                resultObtenu.AddCell(new Phrase(row[7], font));
                result.Add(resultObtenu);
            }

            return result;
        }
    }
}
