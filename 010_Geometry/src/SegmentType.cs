namespace Geometry
{
    public enum SegmentType
    {
        Straight, CircleArc
    }
    /// <summary>
    /// Polygon kinds used by the drawing service figures.
    /// </summary>
    public enum PolygonType
    {
        Normal,
        InvertedArc,
        DoubleArc
    }
}
