/*
 * Checks Position coordinate-system strings, where a system is a permutation of X, Y and Z and a
 * lowercase letter inverts that axis. It covers conversion to IEC 61217 and between systems, and
 * which strings count as valid.
 */
using WelviMex.BObjects;

namespace WelviMex.Tests;

public class PositionTests
{
    private static IEnumerable<string> Systems()
    {
        foreach (var order in new[] { "XYZ", "XZY", "YXZ", "YZX", "ZXY", "ZYX" })
        {
            for (int signs = 0; signs < 8; signs++)
            {
                // Bit i of signs lowercases letter i, giving 6 orders × 8 sign patterns = 48
                // systems.
                yield return new string(order.Select((c, i) => (signs >> i & 1) == 1 ? char.ToLower(c) : c).ToArray());
            }
        }
    }

    [Fact]
    public void EachLetterMapsAComponentToAnIecAxis()
    {
        // In yXz, 1 is -Y, 2 is X and 3 is -Z, which gives IEC (2, -1, -3).
        var iec = new Position("yXz", 1, 2, 3).ToIec61217();
        Assert.Equal((2.0, -1.0, -3.0, "XYZ"), (iec.XCoordinate, iec.YCoordinate, iec.ZCoordinate, iec.CoordinateSystem));

        var other = new Position("yXz", 1, 2, 3).Transform("Zxy");
        // From IEC (2, -1, -3), Zxy reads Z = -3, -X = -2 and -Y = 1.
        Assert.Equal((-3.0, -2.0, 1.0), (other.XCoordinate, other.YCoordinate, other.ZCoordinate));

        var point = new Position(1, 2, 3);
        foreach (var system in Systems())
        {
            var back = point.Transform(system).ToIec61217();
            Assert.Equal((1.0, 2.0, 3.0), (back.XCoordinate, back.YCoordinate, back.ZCoordinate));
        }
    }

    [Fact]
    public void OnlyPermutationsOfXyzAreSystems()
    {
        Assert.Equal(48, Systems().Count(Position.ValidateAsACoordinateSystem));
        Assert.False(Position.ValidateAsACoordinateSystem("XXY"));
        Assert.False(Position.ValidateAsACoordinateSystem("XY"));
        Assert.False(Position.ValidateAsACoordinateSystem(null));
        Assert.Throws<NotImplementedException>(() => new Position("DICOM", 1, 2, 3).ToIec61217());
        // Adding positions from different systems throws instead of converting.
        Assert.Throws<ArgumentException>(() => new Position(1, 2, 3) + new Position("XzY", 1, 2, 3));
    }
}
