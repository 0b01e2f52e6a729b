/*
 * Feeds single configuration lines, split on semicolons, to the configuration service's private
 * Configuration_valeurs_config by reflection. TargetInvocationException is unwrapped so that the
 * assertions see the parser's own exception.
 */
using System.Reflection;
using WelviMex.Hardware;
using WelviMex.Properties;
using WelviMex.Services;

namespace WelviMex.Tests;

[Collection("started system")]
public class ConfigurationParserTests
{
    private static void Read(string line)
    {
        var service = ServiceFactory.Instance.GetConfigurationService();
        var method = service.GetType().GetMethod("Configuration_valeurs_config", BindingFlags.Instance | BindingFlags.NonPublic);
        try
        {
            method.Invoke(service, new object[] { line.Split(';') });
        }
        catch (TargetInvocationException e)
        {
            throw e.InnerException;
        }
    }

    [Fact]
    public void BadLinesAreRejected()
    {
        // The cases are a non-numeric second field, fewer than four fields, an undefined head, and
        // the IEC61217 name. The last assertion shows that the rejected lines leave the coordinate
        // system unchanged.
        Assert.Throws<FormatException>(() => Read("2;axis;;X"));
        Assert.Throws<IndexOutOfRangeException>(() => Read("2;60"));
        Assert.Equal(Messages.Exception_TetNonDef, Assert.Throws<Exception>(() => Read("9;60;;Y")).Message);
        Assert.Contains("deprecated", Assert.Throws<Exception>(() => Read("0;11;;IEC61217")).Message);
        Assert.Equal("XYZ", HitSystem.Instance.CoordinateSystem);
    }

    [Fact]
    public void VersionOneAcceptsCoordinateSystemNamesAndSkipsHeadOne()
    {
        var system = HitSystem.Instance;
        try
        {
            // Version 1.0 comes first because the dicom name and the skipping of head 1's line
            // depend on it. The finally block restores version 2.1 and XYZ for the other tests in
            // the collection.
            Read("0;0;;1.0");
            Read("0;11;;dicom");
            Read("1;60;;Z");
            Assert.Equal("XzY", system.CoordinateSystem);
            Assert.Equal(AxeEnum.X, system.TetesMap[1].IEC61217Axe);
        }
        finally
        {
            Read("0;0;;2.1");
            Read("0;11;;XYZ");
        }
    }
}
