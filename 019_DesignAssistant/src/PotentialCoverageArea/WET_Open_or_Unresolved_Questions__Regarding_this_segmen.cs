/*
 * Holds the dimension record that the lookup tables pass to PCA. It also provides helpers that
 * turn a shape about a point by a fixed angle chosen from a sidewall spraying direction.
 */
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace PotentialCoverageArea
{
    /// <summary>
    /// Plain data holder. Among the shown tables only the sidewall rows set Width; it stays 0
    /// otherwise.
    /// </summary>
    public class PCAGeometric
    {
        public double MaxArea { get; set; }
        public double MaxSpacing { get; set; }
        public double Radius { get; set; }

        public double Width { get; set; }

        public PCAGeometric()
        {

        }
    }
    internal static class PCARotation
    {
        /// <summary>
        /// Rotates the given polyline in place about rotationPoint: Normal by π, LeftToRight by
        /// 3π/2 and RightToLeft by π/2. Any other value leaves it unchanged. The same object is
        /// returned.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Polyline RotatePCAPolyline(SidewallSprayingOrientation sprayingOrientation, Autodesk.AutoCAD.DatabaseServices.Polyline PCAPolyline, Point3d rotationPoint)
        {
            switch (sprayingOrientation)
            {
                case SidewallSprayingOrientation.Normal:
                    PCAPolyline.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, rotationPoint));
                    break;
                case SidewallSprayingOrientation.LeftToRight:
                    PCAPolyline.TransformBy(Matrix3d.Rotation(Math.PI + Math.PI / 2, Vector3d.ZAxis, rotationPoint));
                    break;
                case SidewallSprayingOrientation.RightToLeft:
                    PCAPolyline.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, rotationPoint));
                    break;
                default:
                    break;
            }


            return PCAPolyline;
        }

        /// <summary>
        /// Applies the same rotations to any entity, such as a region, about the sprinkler
        /// position. For None it applies the optional rotation in radians when one is given, and
        /// otherwise does nothing. A polyline and its region turned this way stay aligned only if
        /// both get the same orientation.
        /// </summary>
        public static Autodesk.AutoCAD.DatabaseServices.Entity RotatePCA(SidewallSprayingOrientation sprayingOrientation, Autodesk.AutoCAD.DatabaseServices.Entity PCARegion, Point3d SprinklerPosition, double? rotation = null)
        {
            switch (sprayingOrientation)
            {
                case SidewallSprayingOrientation.Normal:
                    PCARegion.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, SprinklerPosition));
                    break;
                case SidewallSprayingOrientation.LeftToRight:
                    PCARegion.TransformBy(Matrix3d.Rotation(Math.PI + Math.PI / 2, Vector3d.ZAxis, SprinklerPosition));
                    break;
                case SidewallSprayingOrientation.RightToLeft:
                    PCARegion.TransformBy(Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, SprinklerPosition));
                    break;
                case SidewallSprayingOrientation.None:
                    if(rotation != null)PCARegion.TransformBy(Matrix3d.Rotation((double)rotation, Vector3d.ZAxis, SprinklerPosition));
                    break;
                default:
                    break;
            }
            return PCARegion;
        }
    }
}
