/*
 * Builds the plan outline of one sprinkler's potential coverage area and keeps it placed in the
 * drawing. The constructor picks a lookup table by sprinkler type and takes a PCAGeometric from
 * it. It then draws a closed polyline at the origin, centred for pendent sprinklers and with the
 * base midpoint at the origin for sidewall ones, and builds a matching region from it. Position
 * and Rotation then apply the same transform to the polyline, the region and the optional
 * extension line. Polyline has a public setter, but assigning it does not rebuild Region; only the
 * constructor and ModifySidewallPCAForBase do that.
 */
using Acad = Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using PelnoFen.Enums;
using System;

namespace PotentialCoverageArea
{
    public class PCA
    {        
        /// <summary>
        /// Holds the table values the drawing methods read; an unlisted sprinkler type leaves it
        /// with every property at zero.
        /// </summary>
        private PCAGeometric _pcaGeometric;
        /// <summary>
        /// Read by ModifySidewallPCAForBase to choose the size of its base correction.
        /// </summary>
        protected readonly Unit _unit;
        private readonly SprinklerType _sprinklerType;
        private readonly SprinklerOrientation _sprinklerOrientation;
        /// <summary>
        /// Reference point for moves and rotations: the centroid for pendent areas and vertex 0
        /// (the base midpoint) for sidewall areas.
        /// </summary>
        private Point3d _position { get; set; }
        public Point3d Position
        {
            get { return _position; }
            set
            {
                // The setter moves by the difference from the old position, so the shapes must
                // already sit at _position. For example, going from (0,0) to (100,50) shifts the
                // polyline, region and line by (100,50).
                var vector = _position.GetVectorTo(value);
                ((Entity)Polyline).TransformBy(Matrix3d.Displacement(vector));
                ((Entity)Region).TransformBy(Matrix3d.Displacement(vector));
                _position = value;
                
                // The extension line is optional and is only moved when it has been set.
                if(SmallRoomExtensionLine != null)
                {
                    ((Entity)SmallRoomExtensionLine).TransformBy(Matrix3d.Displacement(vector));
                }
            }
        }
        /// <summary>
        /// Set-only and relative: each assignment rotates the shapes by that many radians about the
        /// current position around Z. The angle is not stored, so setting 0.5 twice gives 1.0 in
        /// total.
        /// </summary>
        public double Rotation
        {
            set
            {
                ((Entity)Polyline).TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
                ((Entity)Region).TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
                if (SmallRoomExtensionLine != null)
                {
                    ((Entity)SmallRoomExtensionLine).TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
                }
            }
        }
        public bool ModifySidewallPCAForBase
        {
            set
            {
                // Setting false does nothing. Setting true lengthens both side edges past the base
                // by the correction and moves vertex 0 down onto the new base; setting true a
                // second time moves them again.
                if (value)
                {
                    int correction = _unit == Unit.Imperial ? 8 : 200;
                    // The vector from vertex 2 to vertex 1 points down the right side toward the
                    // base, so vertex 1 moves outward. With the imperial correction, (W/2, 0)
                    // becomes (W/2, −8).
                    var vectorr = Polyline.GetPoint2dAt(2).GetVectorTo(Polyline.GetPoint2dAt(1)).GetNormal() * correction;
                    Polyline.SetPointAt(1, Polyline.GetPoint2dAt(1).Add(vectorr));

                    // The last vertex is moved the same way along the left edge; in both sidewall
                    // outlines the final segment runs down to the base.
                    vectorr = Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 2).GetVectorTo(Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 1)).GetNormal() * correction;
                    Polyline.SetPointAt(Polyline.NumberOfVertices - 1, Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 1).Add(vectorr));
                    var line = new Line(Polyline.GetPoint3dAt(1), Polyline.GetPoint3dAt(Polyline.NumberOfVertices - 1));
                    // Projecting vertex 0 onto the segment between the two moved corners keeps it
                    // on the new base line. _position is not changed here and still holds the old
                    // vertex 0.
                    var newPoint3d = ((Curve)line).GetClosestPointTo(Polyline.GetPoint3dAt(0), false);
                    Polyline.SetPointAt(0, newPoint3d.Convert2d());
                    // The region is rebuilt from the edited polyline, because moving vertices does
                    // not update it.
                    Region = Utilities.ToRegion(Polyline);
                }
            }
        }
        public Polyline Polyline { get; set; }
        public Region Region { get; private set; }
        public Line SmallRoomExtensionLine { get; set; }
        /// <summary>
        /// The spacing and coverage strings default to "dontConsider", which no table lists, so any
        /// table that reads a string left at its default throws.
        /// </summary>
        public PCA(Unit unit, SprinklerType sprinklerType, SprinklerOrientation sprinklerOrientation,
                    string pendentSpacing = "dontConsider", string sidewallSpacing = "dontConsider",
                        string pendentCoverage = "dontConsider", string sidewallCoverage = "dontConsider")
        {
            _pcaGeometric = new PCAGeometric();
            _unit = unit;
            _sprinklerType = sprinklerType;
            _sprinklerOrientation = sprinklerOrientation;
            // Each table throws on an unknown string, so a bad combination fails here before
            // anything is drawn.
            switch (sprinklerType)
            {
                case SprinklerType.StandardSpray:
                    _pcaGeometric = StandardSpray.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                case SprinklerType.Residential:
                    _pcaGeometric = Residential.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                case SprinklerType.Extended:
                    _pcaGeometric = Extended.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                case SprinklerType.ESFR:
                    _pcaGeometric = ESFR.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                case SprinklerType.ControlMode:
                    _pcaGeometric = CMSA.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                default:
                    break;
            }
            // Pendent areas are anchored at their centroid; sidewall areas are anchored at vertex
            // 0, which sits at the base midpoint.
            switch (_sprinklerOrientation)
            {
                case SprinklerOrientation.Pendent:
                    Polyline = DrawPolyLinePendent();
                    _position = Polyline.Centroid();
                    break;
                case SprinklerOrientation.Sidewall:
                    Polyline = DrawPolyLineSidewall();
                    _position = Polyline.GetPoint3dAt(0);
                    break;
                default:
                    break;
            }
            Region = Utilities.ToRegion(Polyline);
        }

        /// <summary>
        /// Draws a pendent area centred on the origin: a MaxSpacing square when Radius is 0,
        /// otherwise an octagon whose four corner segments are arcs of that radius.
        /// </summary>
        private Polyline DrawPolyLinePendent()
        {
            Polyline polyline = new Polyline();

            Point2d point = Point2d.Origin;
            double RM = _pcaGeometric.MaxSpacing;

            // Radius 0 gives a plain square; MaxSpacing 180 gives corners from (−90, −90) to (90,
            // 90).
            if (_pcaGeometric.Radius == 0)
            {
                point = new Point2d(-RM / 2, -RM / 2);
                polyline.AddVertexAt(0, point, 0, 0, 0);
                point += new Vector2d(RM, 0);
                polyline.AddVertexAt(1, point, 0, 0, 0);
                point += new Vector2d(0, RM);
                polyline.AddVertexAt(2, point, 0, 0, 0);
                point += new Vector2d(-RM, 0);
                polyline.AddVertexAt(3, point, 0, 0, 0);
                polyline.Closed = true;
            }
            else
            {
                // DM is the side length that yields MaxArea when paired with MaxSpacing, and delta
                // is how far each corner is cut back along each edge. With MaxArea 28800,
                // MaxSpacing 180 and Radius 120: DM = 160, delta = 10, and the chord is 10√2 ≈
                // 14.14.
                double DM = _pcaGeometric.MaxArea / _pcaGeometric.MaxSpacing;
                double delta = (_pcaGeometric.MaxSpacing - DM) / 2;
                double deltaDiagonal = Math.Pow(2, 0.5) * delta;
                double bulgNew = BuldgeUtils.GetBuldge(_pcaGeometric.Radius, deltaDiagonal);

                // In that example the vertices start at (−80, −90) and go round counter-clockwise.
                // Every odd vertex carries the negated bulge, so the segment leaving it is a
                // corner arc, such as (80, −90) to (90, −80).
                point = new Point2d(-RM / 2 + delta, -RM / 2);
                polyline.AddVertexAt(0, point, 0, 0, 0);
                point += new Vector2d(_pcaGeometric.MaxSpacing - 2 * delta, 0);
                polyline.AddVertexAt(1, point, -bulgNew, 0, 0);

                point += new Vector2d(delta, delta);
                polyline.AddVertexAt(2, point, 0, 0, 0);
                point += new Vector2d(0, _pcaGeometric.MaxSpacing - 2 * delta);
                polyline.AddVertexAt(3, point, -bulgNew, 0, 0);

                point += new Vector2d(-delta, delta);
                polyline.AddVertexAt(4, point, 0, 0, 0);
                point += new Vector2d(-(_pcaGeometric.MaxSpacing - 2 * delta), 0);
                polyline.AddVertexAt(5, point, -bulgNew, 0, 0);

                point += new Vector2d(-delta, -delta);
                polyline.AddVertexAt(6, point, 0, 0, 0);
                point += new Vector2d(0, -(_pcaGeometric.MaxSpacing - 2 * delta));
                polyline.AddVertexAt(7, point, -bulgNew, 0, 0);
                polyline.Closed = true;
            }
            return polyline;
        }

        /// <summary>
        /// Draws a sidewall area with vertex 0 at the origin on the base and the area extending
        /// toward +Y, going counter-clockwise from the base midpoint.
        /// </summary>
        private Polyline DrawPolyLineSidewall()
        {
            Polyline polyline = new Polyline();

            Point2d point = Point2d.Origin;
            double RM = _pcaGeometric.MaxSpacing; 

            if (_pcaGeometric.Radius == 0)
            {
                // When Width equals MaxSpacing, this branch uses MaxSpacing for both sides and
                // gives the same rectangle as the general branch below.
                if (_pcaGeometric.Width == _pcaGeometric.MaxSpacing)
                {
                    polyline.AddVertexAt(0, Point2d.Origin, 0, 0, 0);
                    point += new Vector2d(RM / 2, 0);
                    polyline.AddVertexAt(1, point, 0, 0, 0);
                    point += new Vector2d(0, RM);
                    polyline.AddVertexAt(2, point, 0, 0, 0);
                    point += new Vector2d(-RM, 0);
                    polyline.AddVertexAt(3, point, 0, 0, 0);
                    point += new Vector2d(0, -RM);
                    polyline.AddVertexAt(4, point, 0, 0, 0);
                    polyline.Closed = true;
                }
                else
                {
                    // Draws a rectangle Width wide and MaxSpacing deep: Width 192 and MaxSpacing
                    // 240 give corners at (±96, 0) and (±96, 240).
                    double RMW = _pcaGeometric.MaxSpacing;
                    double Width = _pcaGeometric.Width;

                    polyline.AddVertexAt(0, point, 0, 0, 0);
                    point += new Vector2d(Width / 2, 0);
                    polyline.AddVertexAt(1, point, 0, 0, 0);
                    point += new Vector2d(0, RMW);
                    polyline.AddVertexAt(2, point, 0, 0, 0);
                    point += new Vector2d(-Width, 0);
                    polyline.AddVertexAt(3, point, 0, 0, 0);
                    point += new Vector2d(0, -RMW);
                    polyline.AddVertexAt(4, point, 0, 0, 0);
                    polyline.Closed = true;
                }
            }
            else
            {
                //AF
                double RMW = _pcaGeometric.MaxArea / _pcaGeometric.Width;
                // RMW is the depth MaxArea gives over the full Width, and HC is how far the front
                // corners are cut back in depth. With MaxArea 17280, Width 168 and MaxSpacing 144:
                // RMW ≈ 102.86, HC ≈ 41.14, DM = 120, HE = 12, and DE ≈ 42.86.
                double HC = (_pcaGeometric.MaxSpacing) - RMW;
                //DM
                double DM = _pcaGeometric.MaxArea / _pcaGeometric.MaxSpacing;
                //delta = HE
                double HE = (_pcaGeometric.MaxSpacing - DM) / 2;
                //DE = BF
                double DE = Math.Pow(Math.Pow(HE, 2) + Math.Pow(HC, 2), 0.5);
                // The bulge is computed for an arc of Radius over the chord DE, the straight
                // distance across each cut corner.
                double bulg = BuldgeUtils.GetBuldge(_pcaGeometric.Radius, DE);

                double Width = _pcaGeometric.Width;

                // In that example the vertices run (0, 0), (84, 0), (84, 102.86), (72, 144), (−72,
                // 144), (−84, 102.86), (−84, 0). Vertices 2 and 4 carry the bulge, so the segments
                // into vertices 3 and 5 are the arcs.
                polyline.AddVertexAt(0, point, 0, 0, 0);
                point += new Vector2d(Width / 2, 0);
                polyline.AddVertexAt(1, point, 0, 0, 0);
                point += new Vector2d(0, _pcaGeometric.MaxSpacing - HC);
                polyline.AddVertexAt(2, point, -bulg, 0, 0);
                point += new Vector2d(-HE, HC);
                polyline.AddVertexAt(3, point, 0, 0, 0);
                point += new Vector2d(-(Width - 2 * HE), 0);
                polyline.AddVertexAt(4, point, -bulg, 0, 0);
                point += new Vector2d(-HE, -HC);
                polyline.AddVertexAt(5, point, 0, 0, 0);
                point += new Vector2d(0, -(_pcaGeometric.MaxSpacing - HC));
                polyline.AddVertexAt(6, point, 0, 0, 0);
                polyline.Closed = true;
            }
            return polyline;
        }
    }
}
