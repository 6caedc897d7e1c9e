/*
 * Holds one measured point of a sniffer test as loaded from the server. It adds a fallback point
 * name, derived pass and display values, and equality by circuit and point index, so a set keeps
 * one record per point.
 */
using System;
using PropertyChanged;

namespace MeldeNor.SnifferTests.Viewer;

public class SnifferDataRecord
{
    public long ResultId { get; set; }

    public long CircuitId { get; set; }

    public string Name { get; set; }

    public float ActualRate { get; set; }

    public float AllowedTime { get; set; }

    public float ActualTime { get; set; }

    public float MinRate { get; set; }

    public float MaxRate { get; set; }

    public int Index { get; set; }

    public string Units { get; set; }


    private string _pointName;


    public string PointName
    {
        get
        {
            return _pointName;
        }
        set
        {
            // Null or empty names become a one-based label from Index, so Index 2 gives "Point 3";
            // Index must be assigned first.
            _pointName = string.IsNullOrEmpty(value) ? $"Point {Index + 1}" : value;
        }
    }

    public float PointX { get; set; }

    public float PointY { get; set; }

    public bool RateStatus
    {
        // Passes only when the rate lies strictly between MinRate and MaxRate and is not negative.
        get => ActualRate > MinRate && ActualRate < MaxRate && ActualRate >= 0;
        set => throw new NotImplementedException("This should never be set");
    }

    public string RateDisplay
    {
        get
        {
            // Negative rates show as not tested; G2 keeps two significant digits, so 0.1234 shows
            // as 0.12.
            return ActualRate < 0 ? "Not Tested" : $"{ActualRate:G2}";
        }
        set => throw new NotImplementedException("This should never be set");
    }

    protected bool Equals(SnifferDataRecord other)
    {
        return CircuitId == other.CircuitId && Index == other.Index;
    }

    public override bool Equals(object? obj)
    {
        if (obj is null)
        {
            return false;
        }

        if (ReferenceEquals(this, obj))
        {
            return true;
        }

        if (obj.GetType() != GetType())
        {
            return false;
        }

        return Equals((SnifferDataRecord)obj);
    }

    public override int GetHashCode()
    {
        // Hashes the same two fields that Equals compares, keeping equal records in the same hash
        // bucket.
        return CircuitId.GetHashCode() * 397 ^ Index;
    }
}
