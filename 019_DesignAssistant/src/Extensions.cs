/*
 * Turns AutoCAD regions into fillable geometry and turns polylines back into regions. A region is
 * exploded and its curves chained into polylines by ToPolyline, with arcs stored as bulges from
 * BulgeFromCurve; ToMPolygon then fills each polyline as a solid MPolygon. The other path is
 * GetHatchLoops, which walks the region's boundary representation. It orders each loop's edges
 * with ToOrderedArray and maps them to 2D curves on the region's plane, and ToHatch appends those
 * loops to a solid Hatch. AutoCAD and runtime errors are mostly rethrown as ArgumentException,
 * some after a message box is shown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.BoundaryRepresentation;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.ApplicationServices;
using MessageBox = System.Windows.Forms.MessageBox;


namespace Design_Assistant
{
    public static class Extensions
    {
        /// <summary>Degrees to radians: 90.0.ToRadians() is π/2.</summary>
        public static double ToRadians(this double degrees) => degrees * Math.PI / 180;

        /// <summary>
        /// For a dynamic block reference, returns the name of the dynamic block definition record;
        /// for any other reference, returns its own Name. The definition is read inside a
        /// transaction on the active document's database because GetObject needs a running
        /// transaction. The transaction is committed just to close it.
        /// </summary>
        public static string TrueName(this BlockReference blkRef)
        {
            var sTrueName = string.Empty;
            using (var t = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {

                sTrueName = blkRef.IsDynamicBlock ? ((BlockTableRecord)blkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead))
                    .Name : blkRef.Name;

                t.Commit();
            }

            return sTrueName;
        }
        /// <summary>
        /// Builds one solid MPolygon per polyline that ToPolyline produces from the region. Items
        /// that are not polylines, and polylines with an area under 1 drawing unit squared, are
        /// skipped. A polyline the MPolygon rejects is dropped without raising an error, so the
        /// list may be shorter than the number of loops, or empty.
        /// </summary>
        public static List<MPolygon> ToMPolygon(this Region region, int colorIndex, int transparency)
        {
            var mpolys = new List<MPolygon>();
            using (var cc = region.ToPolyline())
            {
                foreach (var pl in cc)
                {
                    using (var p = pl as Polyline)
                    {
                        if (p == null || p.Area < 1) { continue; }
                        // The polyline is opened so that a last vertex repeating the first counts
                        // as an ordinary duplicate and is removed; it is closed again once the
                        // duplicates are gone.
                        if (p.Closed) { p.Closed = false; }
                        //remove duplicating point if any
                        for (var i = 0; i < p.NumberOfVertices; i++)
                        {
                            for (var j = 0; j < p.NumberOfVertices; j++)
                            {
                                if (i == j) { continue; }
                                if (p.GetPoint3dAt(i) != p.GetPoint3dAt(j)) { continue; }
                                // Removing vertex j shifts the later vertices down, so j is
                                // stepped back to test the vertex that moved into that slot. For
                                // example, A,B,C,A at i=0 finds the match at j=3 and leaves A,B,C.
                                p.RemoveVertexAt(j--);
                            }
                        }
                        p.Closed = true;
                        var mp = new MPolygon();
                        mp.ColorIndex = colorIndex;

                        // The transparency argument is a percentage from 0 to 100 that is mapped
                        // to an alpha from 255 down to 0 using integer division. For example, 40
                        // gives 255*60/100 = 153.
                        mp.Transparency = new Transparency((byte)(((255 * (100 - transparency)) / 100)));
                        try
                        {
                            // The cleaned, re-closed polyline becomes the MPolygon's loop, the
                            // SOLID pattern fills it, and EvaluateHatch computes the fill before
                            // the pattern colour is set to match the entity colour.
                            mp.AppendLoopFromBoundary(p, true, Tolerance.Global.EqualPoint);
                            mp.SetPattern(HatchPatternType.PreDefined, "SOLID");
                            mp.EvaluateHatch(true);

                            mp.PatternColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, (short)colorIndex);

                            mpolys.Add(mp);
                        }
                        catch (Autodesk.AutoCAD.Runtime.Exception)
                        {
                            mp.Dispose();
                            continue;
                        }
                        catch (System.Exception)
                        {
                            mp.Dispose();

                            continue;

                        }
                        p.Dispose();
                    }
                }
            }
            return mpolys;
        }
        /// <summary>
        /// Lazily yields one hatch loop per boundary-representation loop of the region. Because
        /// this is an iterator, the null check and the Brep creation run only at the first
        /// MoveNext, and the Brep is disposed only after enumeration ends. The integer collection
        /// holds one code per curve: 1 for a line, 2 for an arc, 3 for an ellipse and 4 for a
        /// spline. ToHatch passes it straight to Hatch.AppendLoop as the edge types.
        /// </summary>
        public static IEnumerable<(HatchLoopTypes type,
                                   Curve2dCollection boundaries,
                                   IntegerCollection bulges)> GetHatchLoops(
        this Region region,
        Tolerance tolerance = default)
        {
            Assert.IsNotNull(region, nameof(region));
            // A default Tolerance struct means no tolerance was given, so the global tolerance is
            // used for chaining the edges.
            if (tolerance.Equals(default(Tolerance))) tolerance = Tolerance.Global;

            // Plane through the origin with the region's normal; each Convert2d call projects 3D
            // geometry into that plane's 2D coordinates, which is the space hatch loops are
            // defined in.
            var worldToPlane = new Plane(Point3d.Origin, region.Normal);
            var twoPI = 2 * Math.PI;


            using (var brep = new Brep(region))
            {
                foreach (var complex in brep.Complexes)
                {
                    foreach (var shell in complex.Shells)
                    {
                        foreach (var face in shell.Faces)
                        {
                            foreach (var loop in face.Loops)
                            {
                                var boundaries = new Curve2dCollection();
                                var bulges = new IntegerCollection();

                                // Edges of a loop can come in any order and direction, so their
                                // native geometric curves are chained head-to-tail by
                                // ToOrderedArray, which may reverse some of them. The external
                                // curve wrappers are kept so they can be disposed once the loop is
                                // converted.
                                var externalCurves = loop.Edges
                                    .Select(e => (ExternalCurve3d)e.Curve).ToArray();
                                var curves = externalCurves
                                    .Select(e => e.NativeCurve)
                                    .ToOrderedArray(tolerance);

                                foreach (var ent in curves)
                                {
                                    switch (ent)
                                    {
                                        case LineSegment3d line:
                                            boundaries.Add(new LineSegment2d(
                                                line.StartPoint.Convert2d(worldToPlane),
                                                line.EndPoint.Convert2d(worldToPlane)));
                                            bulges.Add(1);
                                            break;
                                        case CircularArc3d arc:

                                            // A full circle is recognised only when the sweep
                                            // equals exactly 2π; it is then added from its centre
                                            // and radius alone, without angles.
                                            if (arc.EndAngle - arc.StartAngle == twoPI)
                                            {
                                                boundaries.Add(new CircularArc2d(
                                                    arc.Center.Convert2d(worldToPlane), arc.Radius));
                                            }
                                            else
                                            {
                                                bool clockwise;
                                                double rotation;
                                                // Arc angles are measured from the arc's own
                                                // reference vector. Adding that vector's angle in
                                                // the region plane re-bases them on the plane's X
                                                // axis. When the arc's normal points against the
                                                // region normal, the arc runs the other way in the
                                                // plane, so the rotation is negated and the arc is
                                                // marked clockwise.
                                                if (!arc.Normal.IsEqualTo(region.Normal.Negate()))
                                                {
                                                    rotation = arc.ReferenceVector.Convert2d(
                                                        worldToPlane).Angle;
                                                    clockwise = false;
                                                }
                                                else
                                                {
                                                    rotation = -arc.ReferenceVector.Convert2d(
                                                        worldToPlane).Angle;
                                                    clockwise = true;
                                                }

                                                // Au wraps each shifted angle back into 0 to 2π by
                                                // at most one turn. For example, a start of 5.5 plus
                                                // a rotation of 1.2 gives 6.7, which becomes 0.417.
                                                boundaries.Add(new CircularArc2d(
                                                    arc.Center.Convert2d(worldToPlane),
                                                    arc.Radius,
                                                    Au(arc.StartAngle + rotation),
                                                    Au(arc.EndAngle + rotation),
                                                     Vector2d.XAxis, clockwise));
                                            }
                                            bulges.Add(2);
                                            break;
                                        case EllipticalArc3d ellipse:
                                            // Ellipse centre and axes are projected, while the
                                            // radii and parameter angles are passed through
                                            // unchanged.
                                            boundaries.Add(new
                                                EllipticalArc2d(
                                                ellipse.Center.Convert2d(worldToPlane),
                                                ellipse.MajorAxis.Convert2d(worldToPlane),
                                                ellipse.MinorAxis.Convert2d(worldToPlane),
                                                ellipse.MajorRadius,
                                                ellipse.MinorRadius,
                                                ellipse.StartAngle,
                                                ellipse.EndAngle));
                                            bulges.Add(3);
                                            break;
                                        case NurbCurve3d spline:
                                            var controlPoints = new Point2dCollection();
                                            for (var i = 0; i < spline.NumberOfControlPoints; i++)
                                            {
                                                controlPoints.Add(
                                                    spline.ControlPointAt(i).Convert2d(worldToPlane));
                                            }
                                            // The spline keeps its degree, knot vector and
                                            // periodic flag, and its control points are projected
                                            // one by one into the plane.
                                            boundaries.Add(new NurbCurve2d(spline.Degree, spline.Knots,
                                                controlPoints, spline.IsPeriodic(out _)));
                                            bulges.Add(4);
                                            break;
                                    }
                                }
                                // The native curves have already been converted into new 2D
                                // objects, so the external curve wrappers are no longer needed and
                                // are released here.
                                foreach (var externalCurve in externalCurves)
                                {
                                    externalCurve.Dispose();
                                }

                                // Only the exterior loop of a face is marked External; inner loops
                                // such as holes are yielded as Default.
                                if (loop.LoopType == LoopType.LoopExterior)
                                {
                                    yield return (HatchLoopTypes.External,
                                                     boundaries, bulges);

                                }
                                else
                                {
                                    yield return (HatchLoopTypes.Default,
                                                     boundaries, bulges);
                                }
                            }
                        }
                    }
                }
            }

            double Au(double angle)
            {

                return angle < 0 ? angle + twoPI : angle > twoPI ? angle - twoPI : angle;
            }



        }
        /// <summary>
        /// Builds a region from a single closed polyline. A polyline with an area under 1 gives an
        /// empty Region that is not in any database instead of an error. Only the first region
        /// created from the curve is returned. AutoCAD and general failures are both rethrown as
        /// ArgumentException carrying the original message.
        /// </summary>
        public static Region ToRegion(this Polyline polyline)
        {
            if (polyline.Area < 1)
            {
                return new Region();
            }
            try
            {
                using (var curveCol = new DBObjectCollection() { polyline })
                {
                    var reCol = Region.CreateFromCurves(curveCol);
                    var re = reCol[0] as Region;
                    reCol.Dispose();
                    return re;
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                throw new ArgumentException("\nACAD exception in polylien to region: " + ex.Message);

            }
            catch (System.Exception e)
            {

                throw new ArgumentException("\nsystem exception in polylien to region: " + e.Message);

            }


        }
        /// <summary>
        /// GetReverseParameterCurve reverses the curve it is called on, so the curve is cloned
        /// first. The caller's curve keeps its direction, and the reversed copy is returned.
        /// </summary>
        public static Curve3d GetReversedCurve(this Curve3d curve)
        {
            return ((Curve3d)curve.Clone()).GetReverseParameterCurve();
        }
        /// <summary>
        /// Chains curves end to end, starting from the first one. Each pass scans for the first
        /// unplaced curve touching either open end of the chain and attaches it there, reversing it
        /// when needed. If no curve touches either end, the curves are not contiguous and an
        /// InvalidOperationException is thrown, which the catch below turns into an
        /// ArgumentException after a message box. Inputs with fewer than two curves come back as
        /// given, possibly as the same array.
        /// </summary>
        public static Curve3d[] ToOrderedArray(this IEnumerable<Curve3d> source,
    Tolerance tolerance = default)
        {
            Assert.IsNotNull(source, nameof(source));

            try
            {
                var items = source as Curve3d[] ?? source.ToArray();
                var length = items.Length;
                if (length < 2) return items;

                if (tolerance.Equals(default(Tolerance))) tolerance = Tolerance.Global;

                var ordered = new Curve3d[length];
                // An entry in unoredered becomes true once that curve has been placed in the
                // chain; entry 0 is the seed curve.
                var unoredered = new bool[length];

                var first = items[0];
                ordered[0] = first;
                unoredered[0] = true;

                var count = 1;

                // front and back are the open start and end points of the chain built so far.
                var front = first.StartPoint;
                var back = first.EndPoint;

                while (count < length)
                {
                    var matched = false;

                    // Worked example: A runs (0,0)→(1,0), B runs (1,1)→(1,0) and C runs
                    // (0,0)→(0,1). B's end meets back, so B is appended reversed and back becomes
                    // (1,1). C's start meets front, so C is prepended reversed. The result is C
                    // reversed, A, B reversed.
                    for (var i = 1; i < length; ++i)
                    {
                        if (unoredered[i]) continue;

                        var ent = items[i];

                        if (back.IsEqualTo(ent.StartPoint, tolerance))
                        {
                            back = ent.EndPoint;
                            ordered[count] = ent;
                            matched = unoredered[i] = true;
                            break;
                        }

                        if (back.IsEqualTo(ent.EndPoint, tolerance))
                        {
                            back = ent.StartPoint;
                            ordered[count] = ent.GetReversedCurve();
                            matched = unoredered[i] = true;
                            break;
                        }

                        if (front.IsEqualTo(ent.EndPoint, tolerance))
                        {
                            front = ent.StartPoint;
                            // Prepending shifts the count curves already placed one slot right;
                            // slot count is still free, so nothing is overwritten.
                            for (var j = count; j > 0; --j) ordered[j] = ordered[j - 1];
                            ordered[0] = ent;
                            matched = unoredered[i] = true;
                            break;
                        }

                        if (front.IsEqualTo(ent.StartPoint, tolerance))
                        {
                            front = ent.EndPoint;
                            for (var j = count; j > 0; --j) ordered[j] = ordered[j - 1];
                            ordered[0] = ent.GetReversedCurve();
                            matched = unoredered[i] = true;
                            break;
                        }
                    }

                    if (!matched)
                        throw new InvalidOperationException("Non-contiguous curves");

                    ++count;
                }
                return ordered;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception e)
            {
                MessageBox.Show(e.Message);
                throw new ArgumentException("AutoDesk Exceptionin to ordered array " );


            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message);
                throw new ArgumentException("AutoDesk Exceptionin region to ordered array");
            }
        }
        /// <summary>
        /// Explodes the region and returns its boundary as curves the caller owns. Closed curves
        /// are passed through as they are. Open pieces are chained into new lightweight polylines
        /// by matching end points, with arcs stored as bulges. Sub-regions from the explode are
        /// converted recursively. A zero-area region gives an empty collection.
        /// </summary>
        public static DBObjectCollection ToPolyline(this Region reg)
        {
            try
            {
                var plines = new DBObjectCollection();
                var exploded = new DBObjectCollection();

                if (reg.Area == 0) return exploded;

                ((Entity)reg).Explode(exploded);
                var projectPlane = new Plane(new Point3d(0, 0, 0), reg.Normal);
                using (projectPlane)
                {


                    bool flag = false;

                    while (flag == false && exploded.Count > 0)
                    {
                        // haveEnd counts exploded items that are not curves, such as sub-regions;
                        // chaining stops once only that many items remain.
                        int mustStart = 0;

                        int haveEnd = 0;

                        int firstByEnd = -1;

                        for (int i = 0; i < exploded.Count; i++)
                        {
                            if ((exploded[i] as Curve) == null)
                            {
                                haveEnd++;
                                continue;
                            }
                            var cur = (Curve)exploded[i];

                            // A closed curve is already a full loop, so it moves straight to the
                            // result. The index is stepped back because removing it shifts the
                            // next item into slot i.
                            if (cur.Closed)
                            {
                                plines.Add(cur);
                                exploded.Remove(cur);
                                i--;
                                continue;
                            }
                            else
                            {
                                ++mustStart;
                                if (firstByEnd == -1)
                                {
                                    firstByEnd = i;
                                }
                                continue;
                            }
                        }

                        if (firstByEnd >= 0)
                        {

                            var fCurve = (Curve)exploded[firstByEnd];

                            // The polyline takes the region's layer, colour and other entity
                            // properties. Its first segment is the first open curve, and the bulge
                            // for an arc is stored on its start vertex.
                            var newPl = new Polyline();
                            newPl.SetPropertiesFrom(reg);

                            newPl.AddVertexAt(newPl.NumberOfVertices, fCurve.StartPoint.Convert2d(projectPlane), BulgeFromCurve(fCurve, false), 0, 0);
                            newPl.AddVertexAt(newPl.NumberOfVertices, fCurve.EndPoint.Convert2d(projectPlane), 0, 0, 0);



                            exploded.Remove(fCurve);

                            var nextToCheck = fCurve.EndPoint;
                            fCurve.Dispose();

                            // preLenght starts one above the count, so the loop always runs at
                            // least once. It stops once a full scan finds no curve touching
                            // nextToCheck, or once only non-curve items remain.
                            int preLenght = exploded.Count + 1;

                            while (exploded.Count > haveEnd && exploded.Count < preLenght)
                            {

                                preLenght = exploded.Count;
                                foreach (var obj in exploded)
                                {
                                    Curve c = obj as Curve;
                                    if (c != null)
                                    {

                                        if (c.StartPoint == nextToCheck || c.EndPoint == nextToCheck)
                                        {
                                            //bulges are relevant to next point then start on cureve
                                            // so if we are ending on point we need to add a previus bulge other wise the current

                                            double bulge = BulgeFromCurve(c, c.EndPoint == nextToCheck);
                                            if (bulge != 0)
                                            { newPl.SetBulgeAt(newPl.NumberOfVertices - 1, bulge); }
                                            if (c.StartPoint == nextToCheck)
                                            {
                                                nextToCheck = c.EndPoint;
                                            }
                                            else
                                            {
                                                nextToCheck = c.StartPoint;
                                            }

                                            newPl.AddVertexAt(newPl.NumberOfVertices, nextToCheck.Convert2d(projectPlane), 0, 0, 0);



                                            exploded.Remove(c);
                                            c.Dispose();
                                            break;
                                        }
                                    }

                                }

                            }
                            // Vertices were added in the region plane's 2D coordinates, so the
                            // finished polyline is mapped back into world space with PlaneToWorld.
                            newPl.TransformBy(Matrix3d.PlaneToWorld(projectPlane));

                            plines.Add(newPl);



                            if (exploded.Count == haveEnd)
                            {
                                flag = true;
                            }
                        }

                        // Items left after chaining that are regions are each turned into
                        // polylines by a recursive call, and their results are added to this
                        // one's.
                        if (haveEnd > 0 && exploded.Count > 0)
                        {

                            foreach (var obj in exploded)
                            {
                                if ((obj as Region) != null)
                                {
                                    var r = (Region)obj;
                                    foreach (DBObject n in ToPolyline(r))
                                    {
                                        plines.Add(n);
                                    }
                                    exploded.Remove(r);
                                    r.Dispose();

                                }
                            }

                        }
                        if (exploded.Count == 0)
                        {
                            flag = true;
                        }
                    }
                }
                return plines;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                MessageBox.Show(ex.Message);
                throw new ArgumentException("AutoDesk Exceptionin region to polyline");


            }
            catch (System.Exception e)
            {
                MessageBox.Show(e.Message);
                throw new ArgumentException(e.Message + " AutoDesk Exceptionin region to polyline");
            }
        }
        /// <summary>
        /// Returns a polyline bulge for an arc and 0 for any other curve. Bulge is the tangent of a
        /// quarter of the included angle. Arcs run counter-clockwise from StartAngle, so a start
        /// angle above the end angle means the arc crosses 0, and 2π (8·atan(1)) is subtracted. For
        /// example, a start of 350° and an end of 10° gives a 20° sweep and a bulge of tan(5°) ≈
        /// 0.0875. clockwise flips the sign for arcs walked from end to start.
        /// </summary>
        private static double BulgeFromCurve(Curve cv, bool clockwise)
        {

            try
            {
                double bulge = 0;

                var a = cv as Arc;
                if (a != null)
                {
                    double startAngle;
                    if (a.StartAngle > a.EndAngle)
                    { startAngle = a.StartAngle - 8 * Math.Atan(1); }
                    else
                    {
                        startAngle = a.StartAngle;
                    }

                    bulge = Math.Tan((a.EndAngle - startAngle) / 4);

                    if (clockwise)
                    { bulge = -bulge; }

                }

                return bulge;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                throw new ArgumentException("exception in bulge from curve + " + ex.Message);
            }
            catch (System.Exception e)
            {
                throw new ArgumentException("exception in bulge from curve + " + e.Message);
            }
        }

        /// <summary>
        /// Creates a solid Hatch that is not in any database, using the same colour and
        /// percentage-to-alpha transparency mapping as ToMPolygon. Each loop from GetHatchLoops,
        /// chained with a tolerance of 0.0001, is appended in order. On failure a message box is
        /// shown and the error is rethrown.
        /// </summary>
        public static Hatch ToHatch(this Region region, int colorIndex, int transparency)
        {
            try
            {
                Hatch h = new Hatch();
                h.SetHatchPattern(HatchPatternType.PreDefined, "Solid");
                h.ColorIndex = colorIndex;
                h.Transparency = new Transparency((byte)(((255 * (100 - transparency)) / 100)));
                foreach (var (type,bounds,types)in region.GetHatchLoops(new Tolerance(0.0001,0.0001)))
                {
                    
                    h.AppendLoop(type, bounds, types);
                }
                return h;
            }
            catch (Autodesk.AutoCAD.Runtime.Exception e)
            {
                MessageBox.Show("exception in to hatch");
                throw new ArgumentException(e.Message);
            }
            catch (System.Exception ex)
            {
                MessageBox.Show("exception in to hatch");
                throw ex;
            }
        }

        /// <summary>
        /// Argument checks used by the methods above; each one throws at once instead of returning
        /// a status.
        /// </summary>
        internal static class Assert
        {
            public static void IsNotNull<T>(T obj, string paramName)
                where T : class
            {
                if (obj is null) throw new ArgumentNullException(paramName);
            }

            public static void IsNotEmpty<T>(T obj, string paramName)
                where T : IEnumerable
            {
                // Emptiness is tested by a single MoveNext on a new enumerator, so at most the
                // first element is read.
                if (!obj.GetEnumerator().MoveNext())
                    throw new ArgumentException("Empty sequence", paramName);
            }
        }

    }
}
