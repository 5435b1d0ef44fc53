/*
 * Four shapes; Trapezoid and Trapizoidal are aliases of Trapizoid and CIRCLE of Circular, so each
 * pair compares equal.
 */
namespace PelnoFen.Enums.BRAVOTRAObjects
{
    public enum OffsetShape
    {
        None,
        Rectangular,
        Circular,
        Trapizoid,
        Trapezoid = Trapizoid,
        Trapizoidal = Trapizoid,
        CIRCLE = Circular
    }

}
