/*
 * Tests whether a value lies strictly between two bounds, which may be given in either order.
 */
using Autodesk.AutoCAD.EditorInput;

namespace Design_Assistant
{
    public static class RangeUtils
    {
        public struct Range
        {
            public Range(double x, double y)
            {
                X = x;
                Y = y;
            }

            public double X;
            public double Y;

        }

        public static bool IsInRange(Range range, double pt)
        {
            // Example: Range(5,1) with 3 is true, but 5 or 1 is false because the ends are
            // excluded, and a range with X equal to Y contains nothing.
            if ((range.X < pt && range.Y > pt) || (range.Y < pt && range.X > pt))
            {
                return true;
            }
            else
            {
                return false;
            }
        }
    }
}
