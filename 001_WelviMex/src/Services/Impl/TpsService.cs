using System;
using System.IO;
using System.Text;

using ZalvariaUtil;

using WelviMex.BObjects;
using WelviMex.TPS;
using WelviMex.TPSFileFormat;

namespace WelviMex.Services.Impl;

//**********************************************************************************************
/**
 * Transverse \Axis\ export Service.
 */
internal class TpsService: ITpsService
{
    public RtPlan ParseFichierTps(byte[] contenuFichier, TpsSourceDefinition source)
    {
        IniFile iniFile = new(contenuFichier, ";");

        // Verification de l'entete
        RtPlan result;

        // Lpa lecture
        if (iniFile.GetValue("PatientData", "Name", "notset") != "notset")
        {
            var convertError = iniFile.GetValue("General", "Converror", "notset");

            if (convertError != "notset")
                throw new TpsException(convertError);

            ITpsFileParser parserlpavarian = new LapVarianParser();
            result = parserlpavarian.Parse(contenuFichier, source);

        }

        // Fichier Gammex pas reconnu nouvelle RTP
        else if (iniFile.GetValue("Header", "Title", "notset") != "notset")
        {
            throw new TpsException("GAMMEX File format not supported");
        }
        else
        {

            // liste des parser a appliquer sur les autres lp
            using (StreamReader getline = new(new MemoryStream(contenuFichier), Encoding.UTF8))
            {
                // Other formats are told apart by the first line; empty content is an unknown format.
                string buffer = getline.ReadLine()?.Trim() ?? throw new TpsException("Unknown file format.");

                // test si syngo RT en fonction du header
                if (buffer.Contains("!DTPS"))
                {
                    ITpsFileParser parserSyngo = new LapSyngoRTParser();
                    result = parserSyngo.Parse(contenuFichier, source);
                }
                else
                { // tps pinacle
                    ITpsFileParser parserPin = new LapPinacleParser();
                    result = parserPin.Parse(contenuFichier, source);
                }
            }

        }

        return result;
    }

}
