/*
 * Builds one sprinkler's coverage outline from the shared AutomaticBeamRule.InputData. The
 * constructor takes geometry from the lookup for the selected type, draws a closed pendent or
 * sidewall polyline, rotates it half a turn and converts it to a region. The region's centroid
 * becomes Position. Setting Position later moves the polyline and the region by the same
 * displacement, so they stay aligned.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using Point2d = Autodesk.AutoCAD.Geometry.Point2d;
using Vector2d = Autodesk.AutoCAD.Geometry.Vector2d;
using System;

namespace ShadowCalculator;

public class PCA {
    public Polyline Polyline {
        get;
        private set;
    }

    public Region Region {
        get;
        private set;
    }

    /// <summary>
    /// Backing field for the region centroid. The constructor writes it directly, so the shapes are
    /// not moved while it is set there.
    /// </summary>
    private Point3d _position;

    public Point3d Position {
        get => _position;
        set {
            // Moves both entities by the difference from the current position: going from (10,0,0)
            // to (15,5,0) shifts everything by (5,5,0).
            var v = _position.GetVectorTo(value);
            Polyline.TransformBy(Matrix3d.Displacement(v));
            Region.TransformBy(Matrix3d.Displacement(v));
            _position = value;
        }
    }

    public PCA() {
        // A type with no case below leaves this default geometry, with every value zero.
        PCAGeometric pcaGeomPendent = new PCAGeometric();
        switch(AutomaticBeamRule.InputData.SprinklerType) {
            case SprinklerType.StandardSpray:
            pcaGeomPendent = StandardSpray.GetResult();
            break;
            case SprinklerType.Residential:
            pcaGeomPendent = Residential.GetResult();
            break;
            case SprinklerType.ExtendedCoverage:
            pcaGeomPendent = Extended.GetResult();
            break;
            case SprinklerType.EsferK700:
            pcaGeomPendent = ESFR.GetResult();
            break;
            case SprinklerType.CMSA:
            pcaGeomPendent = CMSA.GetResult();
            break;
        }

        // Only Pendent and Sidewall assign Polyline, and the rotation and region steps below need
        // it to be set.
        switch(AutomaticBeamRule.InputData.SprinklerOrientation) {
            case SprinklerOrientation.Pendent: Polyline = DrawPolyLinePendent(pcaGeomPendent); break;
            case SprinklerOrientation.Sidewall: Polyline = DrawPolyLineSidewall(pcaGeomPendent); break;
        }
        // The outline is turned half a turn about the origin before the region is made from it.
        Polyline.TransformBy(Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, Point3d.Origin));
        Region = Polyline.ToRegion();

        // Position starts at the region centroid rather than the origin; for a sidewall outline,
        // whose back edge passes through the origin, the two differ.
        _position = Region.Centroid();
    }

    /// <summary>
    /// Draws a pendent outline centred on the origin: a square with side MaxSpacing when Radius is
    /// 0, otherwise an octagon whose four corners are cut off and replaced by arcs.
    /// </summary>
    private Polyline DrawPolyLinePendent(PCAGeometric pcaGeometric) {
        Polyline pcaPoly = new Polyline();
        Point2d p2 = Point2d.Origin;

        double s = pcaGeometric.MaxSpacing;
        if(pcaGeometric.Radius == 0) {
            p2 = new Point2d(-s / 2, -s / 2);
            pcaPoly.AddVertexAt(0, p2, 0, 0, 0);
            p2 += Vector2d.XAxis * s;
            pcaPoly.AddVertexAt(1, p2, 0, 0, 0);
            p2 += Vector2d.YAxis * s;
            pcaPoly.AddVertexAt(2, p2, 0, 0, 0);
            p2 += Vector2d.XAxis * -s;
            pcaPoly.AddVertexAt(3, p2, 0, 0, 0);
            pcaPoly.Closed = true;
        } else {
            // w is the width across the flats that gives MaxArea at this spacing, and a is the
            // amount cut from each corner along both axes; for area 28800 and spacing 180, w = 160
            // and a = 10.
            var w = pcaGeometric.MaxArea / pcaGeometric.MaxSpacing;
            var a = (pcaGeometric.MaxSpacing - w) / 2;
            // d is the diagonal chord of a cut corner, √2·a, about 14.14 when a = 10; it is passed
            // together with Radius to get the bulge.
            var d = Math.Pow(2, 0.5) * a;
            var b = BuldgeUtils.GetBuldge(pcaGeometric.Radius, d);
            p2 = new Point2d(-s / 2 + a, -s / 2);
            pcaPoly.AddVertexAt(0, p2, 0, 0, 0);
            p2 += Vector2d.XAxis * (s - 2 * a);
            // The negative bulge makes the corner segment after this vertex a clockwise arc, which
            // on this counter-clockwise outline bows outward toward the removed corner.
            pcaPoly.AddVertexAt(1, p2, -b, 0, 0);
            p2 += new Vector2d(a, a);
            pcaPoly.AddVertexAt(2, p2, 0, 0, 0);
            p2 += Vector2d.YAxis * (s - 2 * a);
            pcaPoly.AddVertexAt(3, p2, -b, 0, 0);
            p2 += new Vector2d(-a, a);
            pcaPoly.AddVertexAt(4, p2, 0, 0, 0);
            p2 += Vector2d.XAxis * -(s - 2 * a);
            pcaPoly.AddVertexAt(5, p2, -b, 0, 0);
            p2 += new Vector2d(-a, -a);
            pcaPoly.AddVertexAt(6, p2, 0, 0, 0);
            p2 += Vector2d.YAxis * -(s - 2 * a);
            pcaPoly.AddVertexAt(7, p2, -b, 0, 0);
            pcaPoly.Closed = true;
        }

        return pcaPoly;
    }

    /// <summary>
    /// Draws a sidewall outline whose back edge lies on the x axis, centred on the origin, and
    /// which extends MaxSpacing in +y: a rectangle when Radius is 0, otherwise a rectangle whose
    /// two far corners are cut off and arced.
    /// </summary>
    private Polyline DrawPolyLineSidewall(PCAGeometric pcageometric) {
        Polyline pcaPoly = new Polyline();
        Point2d pt2 = Point2d.Origin;

        double s = pcageometric.MaxSpacing;
        if(pcageometric.Radius == 0) {
            if(pcageometric.Width == pcageometric.MaxSpacing) {
                pcaPoly.AddVertexAt(0, pt2, 0, 0, 0);
                pt2 += new Vector2d(s / 2, 0);
                pcaPoly.AddVertexAt(1, pt2, 0, 0, 0);
                pt2 += new Vector2d(0, s);
                pcaPoly.AddVertexAt(2, pt2, 0, 0, 0);
                pt2 += new Vector2d(-s, 0);
                pcaPoly.AddVertexAt(3, pt2, 0, 0, 0);
                pt2 += new Vector2d(0, -s);
                pcaPoly.AddVertexAt(4, pt2, 0, 0, 0);
                pcaPoly.Closed = true;
            } else {
                var maxSpacing = pcageometric.MaxSpacing;
                var width = pcageometric.Width;
                pcaPoly.AddVertexAt(0, pt2, 0, 0, 0);
                pt2 += new Vector2d(width / 2, 0);
                pcaPoly.AddVertexAt(1, pt2, 0, 0, 0);
                pt2 += new Vector2d(0, maxSpacing);
                pcaPoly.AddVertexAt(2, pt2, 0, 0, 0);
                pt2 += new Vector2d(-width, 0);
                pcaPoly.AddVertexAt(3, pt2, 0, 0, 0);
                pt2 += new Vector2d(0, -maxSpacing);
                pcaPoly.AddVertexAt(4, pt2, 0, 0, 0);
                pcaPoly.Closed = true;
            }
        } else {
            // l is the depth that gives MaxArea at this Width, ccxd is the depth cut from each far
            // corner, and a is the sideways cut; for area 17280, spacing 144 and width 168, l ≈
            // 102.86, ccxd ≈ 41.14 and a = 12.
            var l = pcageometric.MaxArea / pcageometric.Width;
            var ccxd = pcageometric.MaxSpacing - l;
            var w = pcageometric.MaxArea / pcageometric.MaxSpacing;
            var a = (pcageometric.MaxSpacing - w) / 2;
            // d is the chord across the cut corner, √(a² + ccxd²), about 42.86 in that example.
            var d = Math.Pow((Math.Pow(a, 2)) + (Math.Pow(ccxd, 2)), 0.5);
            var b = BuldgeUtils.GetBuldge(pcageometric.Radius, d);
            var width = pcageometric.Width;
            pcaPoly.AddVertexAt(0, pt2, 0, 0, 0);
            pt2 += new Vector2d(width / 2, 0);
            pcaPoly.AddVertexAt(1, pt2, 0, 0, 0);
            pt2 += new Vector2d(0, s - ccxd);
            pcaPoly.AddVertexAt(2, pt2, -b, 0, 0);
            pt2 += new Vector2d(-a, ccxd);
            pcaPoly.AddVertexAt(3, pt2, 0, 0, 0);
            pt2 += new Vector2d(-(width - (2 * a)), 0);
            pcaPoly.AddVertexAt(4, pt2, -b, 0, 0);
            pt2 += new Vector2d(-a, -ccxd);
            pcaPoly.AddVertexAt(5, pt2, 0, 0, 0);
            pt2 += new Vector2d(0, -(s - ccxd));
            pcaPoly.AddVertexAt(6, pt2, 0, 0, 0);
            pcaPoly.Closed = true;
        }

        return pcaPoly;
    }
}
