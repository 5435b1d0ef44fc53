/*
 * Builds a sprinkler's coverage outline as a closed AutoCAD polyline and a matching region, and
 * keeps the two in step as the shape is moved, rotated or reshaped. The constructor takes a set of
 * dimensions (area, spacing, corner radius, width) from the lookup class for the sprinkler type.
 * It then draws either a pendent shape centred on the origin or a sidewall shape whose base
 * midpoint is the origin. Position and Rotation apply one displacement or rotation matrix to the
 * polyline, the region and the optional dashed extension line, so these three stay aligned.
 * ExtendPCAforSmallRoomPendent and ModifySidewallPCAForBase edit or redraw the polyline and then
 * rebuild the region from it.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using Autodesk.AutoCAD.DatabaseServices;
using Design_Assistant;
using NorbeDor;
using Autodesk.AutoCAD.ApplicationServices;
using PelnoFen;

namespace PotentialCoverageArea
{
    public class PCA
    {
        /// <summary>
        /// Dimensions returned by the lookup tables; every drawing method derives its vertices from
        /// these values.
        /// </summary>
        private PCAGeometric _pcaGeometric;
        /// <summary>
        /// Running total of all rotations applied through Rotation, in radians, since
        /// Matrix3d.Rotation takes radians.
        /// </summary>
        private double _rotation;
        /// <summary>
        /// Read only by ModifySidewallPCAForBase, to pick the size of the base shift.
        /// </summary>
        protected readonly Unit _unit;
        private readonly SprinklerType _sprinklerType;
        private readonly SprinklerOrientation _sprinklerOrientation;

        /// <summary>
        /// Setting a new point moves the shape rather than only storing the value. The vector from
        /// the old to the new position is applied to the polyline, the region and the extension
        /// line if there is one. Example: moving from (0,0,0) to (100,50,0) shifts every vertex by
        /// (100,50,0).
        /// </summary>
        public Point3d Position
        {
            get => _position;
            set
            {
                Vector3d displacement = _position.GetVectorTo(value);
                Polyline.TransformBy(Matrix3d.Displacement(displacement));
                Region.TransformBy(Matrix3d.Displacement(displacement));
                _position = value;
                if (SmallRoomExtensionLine != null) SmallRoomExtensionLine.TransformBy(Matrix3d.Displacement(displacement));
            }
        }

        public Polyline Polyline { get; set; }
        public Region Region { get; private set; }

        /// <summary>
        /// Backing value for Position. The constructor writes it directly, so no transform runs
        /// while the shape is first drawn.
        /// </summary>
        private Point3d _position { get; set; }

        /// <summary>
        /// Dashed line created by ExtendPCAforSmallRoomPendent; otherwise it stays null, which is
        /// why each transform and Dispose checks for it.
        /// </summary>
        public Line SmallRoomExtensionLine { get; set; }

        /// <summary>
        /// Write-only switch; assigning false does nothing. Assigning true pushes the base edge of
        /// a sidewall shape outward, by 8 drawing units in imperial drawings and 200 otherwise, and
        /// then rebuilds the region. It relies on the sidewall vertex layout, with vertex 0 on the
        /// base between vertex 1 and the last vertex.
        /// </summary>
        public bool ModifySidewallPCAForBase
        {
            set
            {
                if (value)
                {                    
                    int shift = _unit == Unit.Imperial ? 8 : 200;
                    // Moves vertex 1 further along the side edge that runs from vertex 2 down to
                    // it. Example for a 192 by 240 rectangle in an imperial drawing: vertex 1 goes
                    // from (96,0) to (96,-8).
                    Vector2d v = Polyline.GetPoint2dAt(2).GetVectorTo(Polyline.GetPoint2dAt(1)).GetNormal() * shift;
                    Polyline.SetPointAt(1, Polyline.GetPoint2dAt(1) + v);
                    // The same move for the last vertex, along the edge from the vertex before it,
                    // so (-96,0) becomes (-96,-8).
                    v = Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 2).GetVectorTo(Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 1)).GetNormal() * shift;
                    Polyline.SetPointAt(Polyline.NumberOfVertices - 1, Polyline.GetPoint2dAt(Polyline.NumberOfVertices - 1) + v);

                    // Vertex 0 is projected onto the new base line between the two moved corners,
                    // so it stays on that edge; in the example it lands at (0,-8).
                    Line l1 = new Line(Polyline.GetPoint3dAt(1), Polyline.GetPoint3dAt(Polyline.NumberOfVertices - 1));
                    Point3d result = l1.GetClosestPointTo(Polyline.GetPoint3dAt(0), false);
                    Polyline.SetPointAt(0, result.Convert2d());
                    // The region is rebuilt rather than transformed, because the polyline's shape
                    // changed and not only its placement.
                    Region = Extensions.ToRegion(Polyline);

                }
            }
        }

        /// <summary>
        /// Each assignment is treated as an extra rotation in radians about Position. The value is
        /// added to the stored total and applied to the polyline, the region and the extension
        /// line. Assigning 0.5 twice leaves Rotation at 1.0, with the shape turned by 1.0 radian in
        /// all.
        /// </summary>
        public double Rotation
        {
            get => _rotation;
            set
            {
                _rotation += value;
                Polyline.TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
                Region.TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
                if (SmallRoomExtensionLine != null) SmallRoomExtensionLine.TransformBy(Matrix3d.Rotation(value, Vector3d.ZAxis, _position));
            }
        }

        /// <summary>
        /// Releases the region, the polyline and, when present, the extension line.
        /// </summary>
        public void Dispose()
        {
            Region.Dispose();
            Polyline.Dispose();
            SmallRoomExtensionLine?.Dispose();

        }

        /// <summary>
        /// Redraws a pendent shape with its lower part stretched downward: by 400 for the rows with
        /// spacing 4600 and by 18 for the rows with spacing 180. It also adds a dashed line from
        /// -MaxSpacing/2 to MaxSpacing/2 at y = -MaxSpacing/2, where the unstretched bottom edge
        /// lies. The vertices are laid out around the origin, as in DrawPolyLinePendent. The
        /// polyline and the region are replaced, not transformed.
        /// </summary>
        public void ExtendPCAforSmallRoomPendent()
        {
            double spacing = _pcaGeometric.MaxSpacing;
            Polyline PCA = new Polyline();
            // Same corner-cut arithmetic as DrawPolyLinePendent. Example for MaxArea 28800 and
            // MaxSpacing 180: shift1 = 160, shift2 = 10, diagDist ≈ 14.14.
            double shift1 = _pcaGeometric.MaxArea / _pcaGeometric.MaxSpacing;
            double shift2 = (_pcaGeometric.MaxSpacing - shift1) / 2;
            double diagDist = Math.Pow(2, 0.5) * shift2;
            double buldge = NSVLibUtils.BuldgeUtils.GetBuldge(_pcaGeometric.Radius, d: diagDist);
            SmallRoomExtensionLine = new Line(new Point3d(-spacing / 2, -spacing / 2, 0), new Point3d(spacing / 2, -spacing / 2, 0));
            SmallRoomExtensionLine.Linetype = LoadLineType.LineType("DASHED");
            // The tests use exact double equality, so only the spacing and area pairs written in
            // the StandardSpray pendent rows reach these branches: 4600 with 20900000 or 18600000,
            // and 180 with 32400 or 28800.
            if (_pcaGeometric.MaxSpacing == 4600 )
            {
                if (_pcaGeometric.MaxArea == 2.09E+07 || _pcaGeometric.MaxArea == 1.86E+07)
                {
                    // Octagon as in DrawPolyLinePendent, except that vertices 0, 1, 2 and 7 (the
                    // bottom edge and the lower ends of the sides) are moved down by 400. The arcs
                    // keep the same bulge.
                    PCA.AddVertexAt(0, new Point2d(-spacing / 2 + shift2, -spacing / 2 - 400), 0, 0, 0);
                    PCA.AddVertexAt(1, new Point2d(spacing / 2 - shift2, -spacing / 2 - 400), -buldge, 0, 0);
                    PCA.AddVertexAt(2, new Point2d(spacing / 2, -spacing / 2 + shift2 - 400), 0, 0, 0);
                    PCA.AddVertexAt(3, new Point2d(spacing / 2, spacing / 2 - shift2), -buldge, 0, 0);
                    PCA.AddVertexAt(4, new Point2d(spacing / 2 - shift2, spacing / 2), 0, 0, 0);
                    PCA.AddVertexAt(5, new Point2d(-spacing / 2 + shift2, spacing / 2), -buldge, 0, 0);
                    PCA.AddVertexAt(6, new Point2d(-spacing / 2, spacing / 2 - shift2), 0, 0, 0);
                    PCA.AddVertexAt(7, new Point2d(-spacing / 2, -spacing / 2 + shift2 - 400), -buldge, 0, 0);
                    PCA.Closed = true;

                }
                Polyline = PCA;
                Region = Design_Assistant.Extensions.ToRegion(PCA);
                return;
            }
            else if (_pcaGeometric.MaxSpacing == 180)
            {
                if (_pcaGeometric.MaxArea == 32400)
                {
                    // Radius-free square with its bottom edge lowered by 18. For spacing 180 the
                    // corners are (-90,-108), (90,-108), (90,90) and (-90,90).
                    PCA.AddVertexAt(0, new Point2d(-spacing / 2, -spacing / 2 - 18), 0, 0, 0);
                    PCA.AddVertexAt(1, new Point2d(spacing / 2, -spacing / 2 - 18), 0, 0, 0);
                    PCA.AddVertexAt(2, new Point2d(spacing / 2, spacing / 2), 0, 0, 0);
                    PCA.AddVertexAt(3, new Point2d(-spacing / 2, spacing / 2), 0, 0, 0);
                    PCA.Closed = true;
                }
                else if(_pcaGeometric.MaxArea == 28800)
                {
                    // Octagon for the 28800 row. With shift2 = 10 the bottom edge runs from
                    // (-80,-108) to (80,-108).
                    PCA.AddVertexAt(0, new Point2d(-spacing / 2 + shift2, -spacing / 2 - 18), 0, 0, 0);
                    PCA.AddVertexAt(1, new Point2d(spacing / 2 - shift2, -spacing / 2 - 18), -buldge, 0, 0);
                    PCA.AddVertexAt(2, new Point2d(spacing / 2, -spacing / 2 + shift2 - 18), 0, 0, 0);
                    PCA.AddVertexAt(3, new Point2d(spacing / 2, spacing / 2 - shift2), -buldge, 0, 0);
                    PCA.AddVertexAt(4, new Point2d(spacing / 2 - shift2, spacing / 2), 0, 0, 0);
                    PCA.AddVertexAt(5, new Point2d(-spacing / 2 + shift2, spacing / 2), -buldge, 0, 0);
                    PCA.AddVertexAt(6, new Point2d(-spacing / 2, spacing / 2 - shift2), 0, 0, 0);
                    PCA.AddVertexAt(7, new Point2d(-spacing / 2, -spacing / 2 + shift2 - 18), -buldge, 0, 0);
                    PCA.Closed = true;
                }
                Polyline = PCA;
                Region = Design_Assistant.Extensions.ToRegion(PCA);
                return;
            }
        }

        /// <summary>
        /// Create PCA object
        /// </summary>
        /// <param name="unit">Unit of the drawing</param>
        /// <param name="sprinklerType">Type of sprinkler head</param>
        /// <param name="sprinklerOrientation">Orientation of sprinkler head</param>
        /// <param name="pendentSpacing">Spacing of a pendent sprinkler head</param>
        /// <param name="sidewallSpacing">Spacing of a sidewall sprinkler head</param>
        /// <param name="pendentCoverage">Coverage of a pendent sprinkler head</param>
        /// <param name="sidewallCoverage">Coverage of a sidewall sprinkler head</param>
        public PCA(Unit unit, SprinklerType sprinklerType, SprinklerOrientation sprinklerOrientation, string pendentSpacing = "dontConsider", string sidewallSpacing = "dontConsider", string pendentCoverage = "dontConsider", string sidewallCoverage = "dontConsider")
        {
            // These all-zero default dimensions stay in place if sprinklerType matches none of the
            // cases below.
            _pcaGeometric = new PCAGeometric();

            _unit = unit;
            _sprinklerType = sprinklerType;
            _sprinklerOrientation = sprinklerOrientation;
            // Each lookup class maps the orientation and one of the string keys to a set of
            // dimensions. Residential keys on the spacing strings and StandardSpray on the
            // coverage strings. Both throw when a key is not in their table, including the default
            // "dontConsider".
            switch (sprinklerType)
            {
                case SprinklerType.Standard:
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
                case SprinklerType.CMSA:
                    _pcaGeometric = CMSA.GetResult(sprinklerOrientation, pendentCoverage, sidewallCoverage, pendentSpacing, sidewallSpacing);
                    break;
                default:
                    break;
            }

            // Pendent shapes are symmetric about the origin, so their centroid is the origin.
            // Sidewall shapes start at vertex 0, the base midpoint, which is also the origin. That
            // point becomes Position, the pivot used by Rotation.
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
            // The region is built from the finished polyline, so both describe the same outline.
            Region = Extensions.ToRegion(Polyline);
        }

        //-------------------------------------------------------------------------
        //--------------------------PRIVATE METHODS--------------------------------
        //-------------------------------------------------------------------------

        private Polyline DrawPolyLinePendent()
        {
            Polyline polyline = new Polyline();
            Point2d insertionPoint = Point2d.Origin;
            double spacing = _pcaGeometric.MaxSpacing;
            // Radius 0 gives a plain square of side MaxSpacing centred on the origin, drawn
            // counterclockwise from the lower-left corner.
            if (_pcaGeometric.Radius == 0)
            {
                insertionPoint = new Point2d(-spacing/2, -spacing/2);
                polyline.AddVertexAt(0, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(spacing, 0);
                polyline.AddVertexAt(1, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(0, spacing);
                polyline.AddVertexAt(2, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-spacing, 0);
                polyline.AddVertexAt(3, insertionPoint, 0, 0, 0);
                polyline.Closed = true;
            }
            else
            {
                // Otherwise each corner of the square is cut off. shift1 = MaxArea / MaxSpacing,
                // and shift2 = (MaxSpacing - shift1) / 2 is how far the cut runs along each edge
                // from the corner, so the chord across the cut is √2·shift2. Example from the
                // StandardSpray "130" row: MaxArea 18720 and MaxSpacing 180 give shift1 = 104,
                // shift2 = 38 and a chord of about 53.74.
                double area = _pcaGeometric.MaxArea;
                double shift1 = area / _pcaGeometric.MaxSpacing;
                double shift2 = (_pcaGeometric.MaxSpacing - shift1) / 2;
                double diagDist = Math.Pow(2, 0.5) * shift2;
                // GetBuldge gives the bulge for an arc of the given radius over that chord. The
                // value is negated on each vertex that starts an arc.
                double buldge = NSVLibUtils.BuldgeUtils.GetBuldge(_pcaGeometric.Radius, d: diagDist);

                // With the example numbers the vertices are (-52,-90), (52,-90), (90,-52),
                // (90,52), (52,90), (-52,90), (-90,52) and (-90,-52). Vertices 1, 3, 5 and 7 carry
                // the bulge, so all four corner segments are arcs, including the closing one from
                // vertex 7 back to vertex 0.
                insertionPoint = new Point2d(-spacing / 2 + shift2, -spacing / 2);
                polyline.AddVertexAt(0, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(spacing - shift2 * 2, 0);
                polyline.AddVertexAt(1, insertionPoint, -buldge, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(shift2, shift2);
                polyline.AddVertexAt(2, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(0, spacing - shift2 * 2);
                polyline.AddVertexAt(3, insertionPoint, -buldge, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-shift2, shift2);
                polyline.AddVertexAt(4, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-(spacing - shift2 * 2), 0);
                polyline.AddVertexAt(5, insertionPoint, -buldge, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-shift2, -shift2);
                polyline.AddVertexAt(6, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(0, -(spacing - shift2 * 2));
                polyline.AddVertexAt(7, insertionPoint, -buldge, 0, 0);

                polyline.Closed = true;
            }
            return polyline;
        }

        /// <summary>
        /// Builds the sidewall shape with vertex 0 at the origin, in the middle of the base edge.
        /// The shape extends MaxSpacing in +y and Width/2 to each side in x. Vertices run from the
        /// base midpoint to the right, up, across and down, and the base edge closes back to vertex
        /// 0, a layout that ModifySidewallPCAForBase relies on.
        /// </summary>
        private Polyline DrawPolyLineSidewall()
        {
            Polyline polyline = new Polyline();
            Point2d insertionPoint = Point2d.Origin;
            double spacing = _pcaGeometric.MaxSpacing;
            if (_pcaGeometric.Radius == 0)
            {
                // Both branches draw the same rectangle when Width equals MaxSpacing; the second
                // branch also handles unequal sides. Example from Residential "16 x 20": Width 192
                // and MaxSpacing 240 give (0,0), (96,0), (96,240), (-96,240) and (-96,0).
                if (_pcaGeometric.Width == _pcaGeometric.MaxSpacing)
                {
                    polyline.AddVertexAt(0, Point2d.Origin, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(spacing / 2, 0);
                    polyline.AddVertexAt(1, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(0, spacing);
                    polyline.AddVertexAt(2, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(-1 * spacing, 0);
                    polyline.AddVertexAt(3, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(0, -spacing);
                    polyline.AddVertexAt(4, insertionPoint, 0, 0, 0);
                    polyline.Closed = true;
                }
                else
                {
                    double spacingParallel = _pcaGeometric.MaxSpacing;
                    double spacingNormal = _pcaGeometric.Width;

                    polyline.AddVertexAt(0, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(spacingNormal / 2, 0);
                    polyline.AddVertexAt(1, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(0, spacingParallel);
                    polyline.AddVertexAt(2, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(-1 * spacingNormal, 0);
                    polyline.AddVertexAt(3, insertionPoint, 0, 0, 0);
                    insertionPoint = insertionPoint + new Vector2d(0, -spacingParallel);
                    polyline.AddVertexAt(4, insertionPoint, 0, 0, 0);
                    polyline.Closed = true;
                }
            }
            else
            {
                // Rounded version. length = MaxArea / Width is where the side edges end, and
                // shift1 = MaxSpacing - length is how far the corner cut runs in y. shift3 =
                // (MaxSpacing - MaxArea / MaxSpacing) / 2 is how far it runs in x, and shift4 is
                // the chord across the cut. Example from the StandardSpray sidewall "120" row
                // (MaxArea 17280, MaxSpacing 144, Width 168): length ≈ 102.86, shift1 ≈ 41.14,
                // shift2 = 120, shift3 = 12, shift4 ≈ 42.86.
                double area = _pcaGeometric.MaxArea;

                double length = area / _pcaGeometric.Width;
                double shift1 = spacing - length;


                double shift2 = area / spacing;
                double shift3 = (spacing - shift2) / 2;


                double shift4 = Math.Pow((Math.Pow(shift3, 2) + Math.Pow(shift1, 2)), 0.5);
                double buldge = NSVLibUtils.BuldgeUtils.GetBuldge(_pcaGeometric.Radius, d: shift4);

                double width1 = _pcaGeometric.Width;


                // With those numbers the vertices are (0,0), (84,0), (84,102.86), (72,144),
                // (-72,144), (-84,102.86) and (-84,0). Only vertices 2 and 4 carry the bulge, so
                // the two far corners are arcs and the base stays straight.
                polyline.AddVertexAt(0, insertionPoint, 0, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(width1 / 2, 0);
                polyline.AddVertexAt(1, insertionPoint, 0, 0, 0);


                insertionPoint = insertionPoint + new Vector2d(0, spacing - shift1);
                polyline.AddVertexAt(2, insertionPoint, -buldge, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-shift3, shift1);
                polyline.AddVertexAt(3, insertionPoint, 0, 0, 0);


                insertionPoint = insertionPoint + new Vector2d(-(width1 - 2 * shift3), 0);
                polyline.AddVertexAt(4, insertionPoint, -buldge, 0, 0);
                insertionPoint = insertionPoint + new Vector2d(-shift3, -shift1);
                polyline.AddVertexAt(5, insertionPoint, 0, 0, 0);


                insertionPoint = insertionPoint + new Vector2d(0, -(spacing - shift1));
                polyline.AddVertexAt(6, insertionPoint, 0, 0, 0);
                polyline.Closed = true;
            }
            return polyline;
        }
    }
}
