/*
 * Feeds plan text as UTF-8 bytes to TpsService.ParseFichierTps, with a source definition that sets
 * only the date format. It covers INI plans made of [PatientData] and [Field n] sections, line
 * plans starting with P1, and plans starting with !DTPS. This class is outside the started-system
 * collection and uses only the service factory.
 */
using System.Text;
using WelviMex.BObjects;
using WelviMex.Services;
using WelviMex.TPS;

namespace WelviMex.Tests;

/// <summary>
/// The error paths and date rules of the three plan formats, through TpsService.
/// </summary>
public class TpsParserTests
{
    static RtPlan Parse(string content, string dateFormat = "DD/MM") =>
        ServiceFactory.Instance.CreateTpsService().ParseFichierTps(Encoding.UTF8.GetBytes(content), new TpsSourceDefinition { DateFormat = dateFormat });

    /// <summary>
    /// A minimal INI plan: the given patient lines and one field F1 with one position line of x, y,
    /// z and an optional title.
    /// </summary>
    static string Ini(string patient, string position = "1, 2, 3, P1") =>
        $"[PatientData]\n{patient}\n\n[Field 1]\nID=F1\nPosition1={position}\n";

    /// <summary>
    /// DD/MM reads 05/06 as 5 June, MM/DD reads it as 6 May, and the two-digit year 61 becomes
    /// 1961.
    /// </summary>
    [Theory]
    [InlineData("DD/MM", "PlanDate=05/06/2024 10:30", "2024-06-05T10:30")]
    [InlineData("MM/DD", "PlanDate=05/06/2024 10:30", "2024-05-06T10:30")]
    [InlineData("DD/MM", "Birthday=12/03/61", "1961-03-12T00:00")]
    public void IniDatesFollowTheSourceDateFormat(string format, string line, string expected)
    {
        var plan = Parse(Ini("ID=7\nName=Doe\n" + line), format);
        var value = line.StartsWith("PlanDate") ? plan.PlanDate : plan.PlanPatient.DateOfBirth.Value;
        Assert.Equal(DateTime.Parse(expected), value);
    }

    [Fact]
    public void UnreadableDatesGiveNoBirthdayAndTheImportTime()
    {
        // 31 February is not a date, so the birthday stays null, and an unreadable PlanDate
        // becomes the import time.
        var ini = Parse(Ini("ID=7\nName=Doe\nBirthday=31/02/1961\nPlanDate=soon"));
        Assert.Null(ini.PlanPatient.DateOfBirth);
        Assert.InRange(ini.PlanDate, DateTime.Now.AddMinutes(-1), DateTime.Now);

        // Line plans give the id, name, birth date, plan date and comment, then one position per
        // line.
        var pinnacle = Parse("P1\nDoe,John\n15/07/1958\nsoon\ncomment\n1,2,3\n");
        Assert.Equal(new DateTime(1958, 7, 15), pinnacle.PlanPatient.DateOfBirth);
        Assert.InRange(pinnacle.PlanDate, DateTime.Now.AddMinutes(-1), DateTime.Now);
    }

    [Fact]
    public void MissingPatientDataLeavesTheIdEmptyOrFails()
    {
        // An INI plan without an ID line gives an empty TpsId rather than an error.
        Assert.Equal("", Parse(Ini("Name=Doe")).PlanPatient.TpsId);
        Assert.Throws<TpsException>(() => Parse("!DTPS\nDoe^John\n"));
        Assert.Throws<NullReferenceException>(() => Parse("P1\nDoe,John\n"));
    }

    [Fact]
    public void BadPositionLinesAreRejectedOrSkipped()
    {
        Assert.Throws<FormatException>(() => Parse(Ini("ID=7\nName=Doe", "1, abc, 3, P1")));
        // A DTPS position line starting with ISO is rejected with the unknown-format message.
        Assert.Equal("Unknown file format.", Assert.Throws<TpsException>(() => Parse("!DTPS\nDoe^John\n12\n01/02/2024\nF\nISO,1,2,3\n")).Message);

        // Pinnacle: a line of two values is skipped, an unreadable value reads 0.
        var positions = Parse("P1\nDoe,John\n071558\n031524143000\nc\n1,x,3\n1,2\n4,5,6\n").FieldsList.Single().Positions;
        Assert.Equal(new[] { "1/0/3", "4/5/6" }, positions.Select(p => $"{p.XCoordinate}/{p.YCoordinate}/{p.ZCoordinate}"));
    }

    [Fact]
    public void TheTitleOfAnIniPositionIsOptional()
    {
        var position = Parse(Ini("ID=7\nName=Doe", "1, 2, 3")).FieldsList.Single().Positions.Single();
        Assert.Equal((1.0, 2.0, 3.0, ""), (position.XCoordinate, position.YCoordinate, position.ZCoordinate, position.Comment));
    }

    [Fact]
    public void ConversionErrorAndOtherHeaderShowTheTpsMessage()
    {
        // A Converror entry under [General] aborts with its own text, and a [Header] file is
        // reported as an unsupported GAMMEX format.
        Assert.Equal("Field F2 lost", Assert.Throws<TpsException>(() => Parse("[General]\nConverror=Field F2 lost\n" + Ini("ID=7\nName=Doe"))).Message);
        Assert.Equal("GAMMEX File format not supported", Assert.Throws<TpsException>(() => Parse("[Header]\nTitle=Plan\n")).Message);
    }
}
