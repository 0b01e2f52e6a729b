/*
 * Maps each archive type to a folder under the ISO-Control root and creates those folders on
 * construction. The constructor creates the current-year folder from GetCQRep for every
 * ArchiveType value, relative to the working directory at that moment; GetQADirectory returns the
 * absolute type folder without the year.
 */
using System;
using System.IO;

namespace WelviMex.Services.Impl;

internal class ArchivageService : IArchivageService
{
    private const string REPERTOIREQUALITE = "ISO-Control";
    private const string REPERTOIRECALIBRATION = "Calibrations";
    private const string REPERTOIREDEPLACEMENT = "Positionings";

    public ArchivageService()
    {
        foreach (ArchiveType typeArchive in Enum.GetValues(typeof(ArchiveType)))
        {
            Directory.CreateDirectory(GetCQRep(typeArchive));
        }
    }

    /// <summary>
    /// Types other than the two listed get an empty name, so Path.Combine puts their year folder
    /// straight under the root.
    /// </summary>
    private static string namedir(ArchiveType typeArchive)
    {
        return typeArchive switch
        {
            ArchiveType.Calibration => REPERTOIRECALIBRATION,
            ArchiveType.Deplacement => REPERTOIREDEPLACEMENT,
            _ => string.Empty,
        };
    }


    public string GetCQRep(ArchiveType typeArchive)
    {
        // New layout ISO-Control/<type>/<year> en prevision des archivages a venir
        return Path.Combine(REPERTOIREQUALITE, namedir(typeArchive), DateTime.Now.Year.ToString());
    }

    public string GetQADirectory(ArchiveType typeArchive)
    {
        return Path.Combine(Directory.GetCurrentDirectory(), REPERTOIREQUALITE, namedir(typeArchive));
    }
}
