using NSVLibUtils;
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;

namespace Design_Assistant
{
    /// <summary>
    /// Works against one room wall outline given at construction, which every OpenInscribed call
    /// intersects with.
    /// </summary>
    public class Inscribed
    {
        Polyline _WallPolyline;

        public Inscribed(Polyline wallPolyline)
        {
            _WallPolyline = wallPolyline;
        }

        #region Open Inscribed

        /// <summary>
        /// This function is meant to create additional segments to an inscribed poly line so that it can me enclosed correctly to form 
        /// two seperate rooms. If the Inscibed polyline is not opened, Room will think theat the rooms are one polyline.
        /// It is necessary to open up but also extend the points in order to make sure the open polyline still line cleanly in the
        /// polyline of the room
        /// </summary>
        /// <param name="InscribedSoffit"></param>
        /// <returns></returns>
        public Polyline OpenInscribed(Polyline InscribedSoffit)
        {
            Polyline newInscribedSoffit = new Polyline();
            // The names are swapped on purpose. The closing segment runs from the last vertex to
            // the first, so its direction points out past vertex 0.
            Point3d lastPoint = InscribedSoffit.GetPoint3dAt(0);
            int lastIndex = InscribedSoffit.NumberOfVertices - 1;
            if (lastIndex > 1 && InscribedSoffit.GetPoint3dAt(lastIndex).IsEqualTo(lastPoint))
                lastIndex--;
            Point3d firstPoint = InscribedSoffit.GetPoint3dAt(lastIndex);

            Polyline CheckForInside = InscribedSoffit.Clone() as Polyline;

            CheckForInside.Closed = true;

            Line line = new Line(firstPoint, lastPoint);
            // The unit direction from the first vertex toward the last. Vertex 0 is stepped one
            // drawing unit along it to start the new leg.
            Vector3d downVector = -1d * FindDirectionVector(line);
            firstPoint = lastPoint;
            firstPoint = firstPoint.Add(downVector);


            // Takes the perpendicular. Probing one unit along it from the stepped point tells
            // which side lies inside the closed copy, and the vector is flipped so it always
            // points away from the soffit.
            downVector = -1d * downVector.RotateBy(Math.PI / 2, Vector3d.ZAxis);

            Point3d midPoint = firstPoint.Add(downVector);
            if (Check.IsPointInside(CheckForInside, midPoint))
            {
                downVector *= -1d;
            }



            // Casts outward from both open ends to the nearest wall. The result is the origin
            // (0,0,0) if the ray hits nothing.
            Point3d endPointFirst = GetClosesstPoint(_WallPolyline, firstPoint, downVector);
            Point3d endPointLast = GetClosesstPoint(_WallPolyline, InscribedSoffit.GetPoint3dAt(0), downVector);


            // New shape: wall hit, original vertices, stepped point, wall hit. The outline becomes
            // open and its ends touch the wall, so the room splits in two.
            newInscribedSoffit.AddVertexAt(0, endPointLast.Convert2d(), 0.0, 0, 0);

            for (int i = 0; i <= lastIndex; i++)
            {
                newInscribedSoffit.AddVertexAt(i + 1, InscribedSoffit.GetPoint2dAt(i), 0.0, 0, 0);
            }

            newInscribedSoffit.AddVertexAt(newInscribedSoffit.NumberOfVertices, firstPoint.Convert2d(), 0.0, 0, 0);
            newInscribedSoffit.AddVertexAt(newInscribedSoffit.NumberOfVertices, endPointFirst.Convert2d(), 0.0, 0, 0);
            return newInscribedSoffit;
        }

        /// <summary>
        /// This is a helper function to determine the direction vector along the soffit line segments (in or out of the soffit polyline)
        /// </summary>
        /// <param name="ln"></param>
        /// <returns></returns>
        private Vector3d FindDirectionVector(Line ln)
        {
            // Divides by the length; OpenInscribed leaves out a last vertex that repeats the first,
            // so the segment has a length.
            return (ln.StartPoint.GetVectorTo(ln.EndPoint)) / ln.Length;
        }
        /// <summary>
        /// This find the closes point that intersects another polyline, in our case we are finding the intersection between the
        /// Inscribed and the main wall polyline
        /// </summary>
        /// <param name="wallPolyline"></param>
        /// <param name="pt"></param>
        /// <param name="vector"></param>
        /// <returns></returns>
        private Point3d GetClosesstPoint(Polyline wallPolyline, Point3d pt, Vector3d vector)
        {
            // The ray is 100000 units long, and hits farther away than that are ignored. The
            // 10000000 start distance below is larger than any hit that can occur.
            Line line = new Line(pt, pt.Add(100000 * vector));
            Point3dCollection intersections = new Point3dCollection();

            wallPolyline.IntersectWith(line, Intersect.OnBothOperands, intersections, System.IntPtr.Zero, System.IntPtr.Zero);

            double closestDist = 10000000;
            Point3d closestPt = new Point3d();
            foreach (Point3d p in intersections)
            {
                if (closestDist > p.DistanceTo(pt))
                {
                    closestPt = p;
                    closestDist = p.DistanceTo(pt);
                }
            }
            return closestPt;
        }
        #endregion
    }
}
