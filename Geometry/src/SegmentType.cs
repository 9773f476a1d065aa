/*
 * Names the two segment shapes: a straight piece or a circular arc.
 */
namespace Geometry
{
    public enum SegmentType
    {
        Straight, CircleArc
    }
}
