/*
 * Wraps a sprinkler block reference. The constructor derives spacing and coverage from InputData,
 * builds a PCA and tags the block with xdata. SetNeighburs must run before ShowResultOnScreen,
 * because RegionToCover walks NeighbourSprinklers. ShowResultOnScreen turns the traced share
 * polyline and its oriented bounding box into hatches and an info text, hides them all, and passes
 * the sprinkler to EntityAppender. The constructor and ShowResultOnScreen read the top
 * transaction, so the caller must already have a transaction open.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using BRAVOTRALayers = PelnoFen.Enums.BRAVOTRALayers;

namespace SprinklerCoverage.Sprinkler
{
    /// <summary>
    /// This class defines sprinkler object, all sprinklers are block with defined name in project
    /// </summary>
    public class PendentSprinkler : AbstractSprinkler
    {
        /// <summary>
        /// Captured when the object is created, so later calls keep using the document that was
        /// active at that moment.
        /// </summary>
        private Document _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        public Hatch CoveredHatch { get; set; }
        public Hatch ActualAreaToCover { get; set; }

        /// <summary>
        /// Stays null until SetNeighburs is called; RegionToCover enumerates it.
        /// </summary>
        public List<PendentSprinkler> NeighbourSprinklers;
        public RegionToCover MyShareToCover;
        public Polyline BoundingBox { get; set; }
        public MText Info { get; set; }

        //Output Data

        public Region CoveredRegion;
        public List<DBText> OutputInfo = new List<DBText>();

        /// <summary>
        /// Spacing must be set before Coverage, because SetCoverage falls back to Spacing ×
        /// Spacing.
        /// </summary>
        public PendentSprinkler(Polyline WallPolyline, BlockReference blkRef) : base()
        {
            SprinklerType = InputData.SprinklerType;
            Spacing = SetSpacing();
            Coverage = SetCoverage();
            PCA = new PotentialCoverageArea.PCA(InputData.Unit, SprinklerType, SprinklerOrientation.Vertical, InputData.PendentSpacing, "dontConsider", InputData.PendentCoverage, "dontConsider");
            PCA.Position = blkRef.Position;
            this.WallPolyline = WallPolyline;
            BlockRef = blkRef;
            // This is null unless the caller has a transaction running.
            Transaction tr = _doc.Database.TransactionManager.TopTransaction;

            Dictionary<string, string> dict = new Dictionary<string, string> { { "type", SprinklerType.ToString() }, { "spacing", Spacing.ToString() }, { "coverage", Coverage.ToString() } };

            // Opens the block for write so SetXdata can attach the type, spacing and coverage
            // strings under the "FindACA" application name.
            tr.GetObject(blkRef.ObjectId, OpenMode.ForWrite);
            XDataUtil.SetXdata(tr, BlockRef, "FindACA", dict);
        }     

        public void ShowResultOnScreen()
        {
            Transaction tr = _doc.Database.TransactionManager.TopTransaction;
            // The RegionToCover constructor does the tracing and the orientation search, and it
            // temporarily hides this block.
            MyShareToCover = new RegionToCover(this);

            BoundingBox = MyShareToCover.BoundingBox;
            BoundingBox.Layer = PelnoFen.Enums.BRAVOTRALayers.BRAVOTRAResults.ToString();
            XDataUtil.SetXdata(tr, BoundingBox, "FindACA", new Dictionary<string, string> { { "type", "BBox" } });
            ActualAreaToCover = Utilities.ToHatch(Utilities.ToRegion(MyShareToCover.SprinklerSharePolyline),240, 60);
            ActualAreaToCover.Layer = PelnoFen.Enums.BRAVOTRALayers.BRAVOTRAResults.ToString();
            XDataUtil.SetXdata(tr, ActualAreaToCover, "FindACA", new Dictionary<string, string> { { "type", "ActualArea" } });
            // Set only when some orientation satisfied both spacing and coverage. The covered
            // region is then the bounding box itself, and the actual-area hatch gets the same
            // colour index 150 as the covered hatch.
            if (MyShareToCover.SprinklerCanCover)
            {
                CoveredRegion = Utilities.ToRegion(BoundingBox);
                ActualAreaToCover.ColorIndex = 150;
                CoveredHatch = Utilities.ToHatch(CoveredRegion, 150, 60);
                CoveredHatch.Layer = PelnoFen.Enums.BRAVOTRALayers.BRAVOTRAResults.ToString();
                XDataUtil.SetXdata(tr, CoveredHatch, "FindACA", new Dictionary<string, string> { { "type", "CoveredHatch" } });

            }
            // The info text and visibility flags are set before the sprinkler is appended, so
            // every result entity goes in hidden.
            SetSprinklerInfo();
            SetTotalVisibilityToFalse();
            EntityAppender output = new EntityAppender(_doc.Database);
            output.Append(this);
            
        }


        /// <summary>
        /// This method will be called after the entire find aca algorithm is done so no other time is allowed
        /// </summary>
        private void SetTotalVisibilityToFalse()
        {
            BoundingBox.Visible = false;
            ActualAreaToCover.Visible = false;
            // CoveredRegion and CoveredHatch are created only in the same SprinklerCanCover
            // branch, so this check covers the hatch.
            if(CoveredRegion != null)
                CoveredHatch.Visible = false;          
                   
        }

        /// <summary>
        /// Builds a hidden MText below the block showing the short side S, the long side L and the
        /// area A of the bounding box. boundingOffset is the larger side of the block's extents.
        /// For a 400 × 300 block the text sits 400 units below the centre, at Z 0, with height 100.
        /// </summary>
        private void SetSprinklerInfo()
        {
            Point3d sprinklerCenter = BlockRef.Position;
            Extents3d blkRefExtends = BlockRef.GeometricExtents;
            double yDiff = blkRefExtends.MaxPoint.Y - blkRefExtends.MinPoint.Y;
            double xDiff = blkRefExtends.MaxPoint.X - blkRefExtends.MinPoint.X;
            double boundingOffset  = Math.Max(yDiff, xDiff);
            Vector3d generalDirection = sprinklerCenter.GetVectorTo(new Point3d(sprinklerCenter.X, sprinklerCenter.Y - boundingOffset, 0));
            // Segments 0 and 1 of the rectangle are adjacent sides, so sorting them gives the
            // shorter side (S) and the longer side (L).
            LineSegment3d horizontalSegment = BoundingBox.GetLineSegmentAt(0);
            LineSegment3d verticalSegment = BoundingBox.GetLineSegmentAt(1);
            double minSegment;
            double maxSegment;

            if(horizontalSegment.Length < verticalSegment.Length)
            {
                minSegment = horizontalSegment.Length;
                maxSegment = verticalSegment.Length;
            }
            else
            {
                minSegment = verticalSegment.Length;
                maxSegment = horizontalSegment.Length;
            }
             // The divisors turn drawing units into display units. In millimetres, a 3000 × 4000
             // box reads S = 3000 mm, L = 4000 mm and A = 12000000 / 1000000 = 12 m². In
             // feet-inch, 120 × 144 reads S = 10 ft, L = 12 ft and A = 17280 / 144 = 120 ft².
             int m_to_mm = 1000000;
            int converter = 1;
            int decimalCount = 0;
            string heightUnit = "mm";
            string areaUnit = "m²";
            if (InputData.Unit == Unit.FEETINCH) { decimalCount = 2; heightUnit = "ft"; areaUnit = "ft²"; m_to_mm = 144;
                converter = 12; }
            var area = InputData.Unit == Unit.MILLIMETER ? Math.Round(maxSegment * minSegment) : Math.Round(maxSegment * minSegment, 2);
            // The text is only stored in Info with its xdata; it is not added to the database
            // here.
            using (Transaction tr = _doc.Database.TransactionManager.StartTransaction())
            {
                Dictionary<string, string> dict = new Dictionary<string, string>
                {{"type", "info" }};
                MText infotText = new MText
                {
                    Width = 0,
                    Attachment = AttachmentPoint.TopCenter,
                    Location = sprinklerCenter.Add(generalDirection),
                    TextHeight = boundingOffset / 4
                };
                infotText.Layer = "BRAVOTRALayout";
                infotText.Contents ="S = " + Math.Round(minSegment/converter, decimalCount) + " " + heightUnit + " \\P" +
                    "L = " + Math.Round(maxSegment/ converter, decimalCount) + " " + heightUnit + "\\P" +
                    "A = " + Math.Round(area/m_to_mm , 2) + " " + areaUnit;
                infotText.Visible = false;
                Info = infotText;
                XDataUtil.SetXdata(tr, Info, "FindACA", dict);
            }
        }

        /// <summary>
        /// The setter writes the flag in its own committed transaction. It queues a graphics flush
        /// only when an outer transaction is still open, then redraws so the change shows at once.
        /// RegionToCover uses this to hide the block while the boundary is traced.
        /// </summary>
        public bool Visible
        {
            get => BlockRef.Visible;
            set
            {
                var _db = this.BlockRef.Database;
                using (Transaction tr = _db.TransactionManager.StartTransaction())
                {
                    tr.GetObject(BlockRef.ObjectId, OpenMode.ForWrite);
                    BlockRef.Visible = value;
                    tr.Commit();
                }


                if (_db.TransactionManager.TopTransaction != null)
                    _db.TransactionManager.QueueForGraphicsFlush();

                _doc.Editor.UpdateScreen();
            }
        }

        public override Point3d Position
        {
            get => BlockRef.Position;

            // Keeps the PCA position in step with the block position.
            set
            {
                BlockRef.Position = value;
                PCA.Position = value;
            }
        }
        public void SetNeighburs(List<PendentSprinkler> totalSprinklers)
        {
            NeighbourSprinklers = FindACA.NeighbourFinder.GetFromList(this, totalSprinklers);
        }

        /// <summary>
        /// Reads only the part of PendentSpacing before "x", with invariant culture, so "." is the
        /// decimal mark. For example, "4.6x4.6" becomes 4.6 × 1000 = 4600 in millimetres, and
        /// "15x15" becomes 15 × 12 = 180 in feet-inch. Throws when that part does not parse.
        /// </summary>
        public double SetSpacing()
        {
            var conversionNumber = 1000;
            if(InputData.Unit == Unit.FEETINCH)
            {
                conversionNumber = 12;
            }
            var heightSymbol = "x";
            var heightIndex = InputData.PendentSpacing.IndexOf(heightSymbol);
            var sSpacing = InputData.PendentSpacing;
            if (heightIndex != -1)
            {
                sSpacing = InputData.PendentSpacing.Substring(0, heightIndex);
            }
            if(double.TryParse(sSpacing, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double value))
            {
                return value * conversionNumber;
            }
            throw (new Exception("Unable to convert spacing to double"));
        }

        /// <summary>
        /// Converts area to squared drawing units: "21" becomes 21000000 in millimetres, or 21 ×
        /// 144 = 3024 otherwise. An unparsable value, such as an empty string, falls back to the
        /// square of the spacing: 4600² = 21160000.
        /// </summary>
        public double SetCoverage()
        {
            if (double.TryParse(InputData.PendentCoverage, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out double value))
            {
                var meter_to_mm = InputData.Unit == Unit.MILLIMETER ? 1000000 : 144;
                return value * meter_to_mm;
            }
            return this.Spacing * this.Spacing;
        }
    }
}
