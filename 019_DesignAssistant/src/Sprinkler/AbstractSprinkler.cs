/*
 * Works out, for one sprinkler placed in an AutoCAD drawing, which part of its potential coverage
 * area (PCA) is covered, uncovered or in shadow, and keeps each result as a region for derived
 * sprinkler types to use. Soffit meshes are clipped to the PCA; red meshes count as uncovered area
 * and cast mesh shadows, the wall polyline casts a wall shadow, and hatches already on the layout
 * layer are read in as previously covered area and removed from the results. The summed shadow is
 * checked against MaxShadow and turned into a coloured text label. The methods share the region
 * fields, so each one disposes and replaces its own result and reads what earlier steps left: mesh
 * intersection and previous coverage first, then wall and mesh shadows, then total shadow,
 * uncovered area and covered area.
 */
using NSVLibUtils;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using GardaVik.Objects;

namespace Design_Assistant.Sprinkler
{
    /// <summary>
    /// Represents an abstract base class for sprinkler types in CAD applications. 
    /// This class is responsible for managing common properties and behaviors 
    /// of sprinklers, including their area, position, and intersections with various geometries.
    /// </summary>
    public abstract class AbstractSprinkler : IDisposable
    {
        #region ELEMENTS

        #region Regions
        //Regions
        protected Region PreviouslyCovered = new Region();
        /// <summary>
        /// Part of the PCA inside the room; wall shadow, mesh shadow and covered area are all
        /// clipped to or built from it.
        /// </summary>
        public Region InRoomPCA { get; protected set; } = new Region();
        public Region OutOfRoomPCA { get; protected set; } = new Region();
        public Region WallShadow { get; protected set; } = new Region();
        public Region MeshShadow { get; protected set; } = new Region();
        /// <summary>
        /// Union of mesh shadow and wall shadow, coloured red when its area exceeds MaxShadow and
        /// green otherwise.
        /// </summary>
        public Region TotalShadow { get; protected set; } = new Region();
        /// <summary>
        /// PCA region minus the wall shadow, rebuilt by FindShadowlessRegion.
        /// </summary>
        public Region ShadowlessRegion { get; protected set; } = new Region();
        /// <summary>
        /// In-room PCA minus uncovered area, minus a red total shadow and minus previously covered
        /// area.
        /// </summary>
        public Region CoveredArea { get; set; } = new Region();
        /// <summary>
        /// Union of the red mesh pieces inside the PCA, less previously covered area.
        /// </summary>
        public Region UncoveredArea { get; set; } = new Region();
        //Lists
        protected List<SoffitStructure> SoffitStructures = new List<SoffitStructure>();
        /// <summary>
        /// Each soffit mesh region clipped to the PCA, keeping only pieces with area above zero;
        /// the mesh colour is copied onto each piece, and the red ones drive uncovered area and
        /// shadows.
        /// </summary>
        protected List<Region> MeshInPCA = new List<Region>();

        //Others

        public DBText ShadowInfo { get; protected set; } = new DBText();
        /// <summary>
        /// Objects whose restricted or intermediate zone holds the last position passed to
        /// CalculateObjectZones; the list is replaced on each call.
        /// </summary>
        public List<INSVObject> NSVObjects { get; protected set; } = new List<INSVObject>();


        #endregion

        #region Fields

        //Fields
        protected Polyline WallPolyline = new Polyline();
        protected Region _wallRegion = new Region();

        #endregion

        #region Properties
        public abstract Point3d Position { get; set; }
        public abstract bool IsUnderSoffit { get; }
        public abstract bool SetMovementBoundaries(WallsAndSoffits wallsAndSoffit, Point3d? position = null);
        protected abstract Point3d MoveSprinklerInAllowedBounds(Point3d cursorPoint);
        protected abstract void DividePCA();
        protected abstract void ChangeLegend();

        /// <summary>
        /// Block shown for the sprinkler; CalculateObjectZones resets it to OrdinaryBlockRef.
        /// </summary>
        public BlockReference BlockRef { get; protected set; }
        protected BlockReference IntermidiateBlockRef { get; set; }
        protected BlockReference OrdinaryBlockRef { get; set; }
        public PelnoFen.Enums.SprinklerType SprinklerType { get; protected set; }
        public string Spacing { get; protected set; }
        public string Coverage { get; protected set; }
        /// <summary>
        /// Largest allowed shadow area, compared directly with region areas, so it is in drawing
        /// area units, not m² or ft².
        /// </summary>
        public double MaxShadow { get; protected set; }
        public double DeflectorToCeiling { get; set; }

        public PotentialCoverageArea.PCA PCA { get; protected set; }
        
        public bool IsInRestricted { get; protected set; }
        public bool IsInIntermediate { get; protected set; }
        protected IPreviousSprinklerAligner _previousSprinklerAlignment;
       
        #endregion

        #endregion

        #region TREATMENT OF REGION
        /// <summary>
        /// Clones both the PCA region and the wall shadow because BooleanOperation empties the
        /// region passed to it; working on clones keeps PCA.Region and WallShadow intact.
        /// </summary>
        protected void FindShadowlessRegion()
        {
            ShadowlessRegion.Dispose();
            ShadowlessRegion = PCA.Region.Clone() as Region;
            if (WallShadow.Area > 0)
            {
                using (Region shadow = WallShadow.Clone() as Region)
                {
                    ShadowlessRegion.BooleanOperation(BooleanOperationType.BoolOperSubtract, shadow);
                }
            }
        }
        #endregion

        #region CALCULATION OF COVERED REGION

        #region AREA

        /// <summary>
        /// Base behaviour only picks the pendent aligner; derived types can override it.
        /// </summary>
        public virtual void Align()
        {
            _previousSprinklerAlignment = new PreivousPendentSprinklerAligner();
        }
        /// <summary>
        /// Rebuilds MeshInPCA: earlier pieces are disposed first so no region is leaked, then every
        /// mesh of every soffit is intersected with a fresh clone of the PCA region.
        /// </summary>
        protected void GetMeshAndPCAIntersection(bool isPendent)
        {
            SoffitColour.SetSoffitColor(this, SoffitStructures, isPendent);
            foreach (Region item in MeshInPCA)
            {
                item.Dispose();
            }
            MeshInPCA.Clear();
            foreach (SoffitStructure soffit in SoffitStructures)
            {
                foreach (Mesh mesh in soffit.TotalMesh)
                {
                    Region meshRegion = mesh.Region.Clone() as Region;
                    using (Region pcaRegion = PCA.Region.Clone() as Region)
                    {
                        meshRegion.BooleanOperation(BooleanOperationType.BoolOperIntersect, pcaRegion);
                    }
                    // Colour is set after the intersection, taken from the source mesh, so later
                    // steps can sort pieces by red and non-red.
                    meshRegion.ColorIndex = mesh.Region.ColorIndex;
                    if (meshRegion.Area > 0)
                    {
                        MeshInPCA.Add(meshRegion);
                    }
                    else
                    {
                        // A mesh outside the PCA gives an empty piece, which is released here
                        // instead of being kept.
                        meshRegion.Dispose();
                    }
                }
            }
        }
        /// <summary>
        /// Reads MeshInPCA, so GetMeshAndPCAIntersection has to run first; PreviouslyCovered is
        /// also subtracted, so SetPreviouslyCoveredArea is expected to have run too.
        /// </summary>
        protected void FindUncoverdRegion()
        {
            UncoveredArea.Dispose();
            UncoveredArea = new Region();
            if (MeshInPCA == null)
            {
                throw new System.Exception("MESH NOT Made yet");
            }
            foreach (Region item in MeshInPCA)
            {
                if (item.ColorIndex == (int)BASE_COLORS.RED)
                {
                    using (Region clone = item.Clone() as Region)
                    {
                        UncoveredArea.BooleanOperation(BooleanOperationType.BoolOperUnite, clone);
                    }
                }
            }
            if (PreviouslyCovered.Area > 0)
            {
                using (Region previouslyCoveredClone = PreviouslyCovered.Clone() as Region)
                {
                    UncoveredArea.BooleanOperation(BooleanOperationType.BoolOperSubtract, previouslyCoveredClone);
                }
            }

        }
        /// <summary>
        /// Example: in-room PCA of 10 units, uncovered 2, red total shadow 1 and previously covered
        /// 3 give 10 - 2 - 1 - 3 = 4 if none of them overlap; a green total shadow is not
        /// subtracted and so counts as covered.
        /// </summary>
        protected void FindCoveredRegion()
        {
            CoveredArea.Dispose();
            CoveredArea = InRoomPCA.Clone() as Region;
            using (Region uncoveredClone = UncoveredArea.Clone() as Region)
            {
                CoveredArea.BooleanOperation(BooleanOperationType.BoolOperSubtract, uncoveredClone);
            }
            if (TotalShadow != null && TotalShadow.ColorIndex == (int)BASE_COLORS.RED)
            {
                using (Region totalShadowClone = TotalShadow.Clone() as Region)
                {
                    CoveredArea.BooleanOperation(BooleanOperationType.BoolOperSubtract, totalShadowClone);
                }
            }
            if (PreviouslyCovered != null)
            {
                using (Region coveredClone = PreviouslyCovered.Clone() as Region)
                {
                    CoveredArea.BooleanOperation(BooleanOperationType.BoolOperSubtract, coveredClone);
                }
            }
        }
        /// <summary>
        /// Fills PreviouslyCovered with the union of layout hatches crossing the room; if the
        /// selection status is not OK, for example when nothing is found, the region is left empty.
        /// </summary>
        public void SetPreviouslyCoveredArea()
        {
            PreviouslyCovered.Dispose();
            PreviouslyCovered = new Region();
            Document document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database database = document.Database;

            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                try
                {
                    Autodesk.AutoCAD.Geometry.Point3dCollection vertices = new Autodesk.AutoCAD.Geometry.Point3dCollection();
                    for (int i = 0; i < WallPolyline.NumberOfVertices; i++)
                    {
                        vertices.Add(WallPolyline.GetPoint3dAt(i));
                    }

                    // Only hatches on the "BRAVOTRALayout" layer count as earlier coverage; the
                    // crossing polygon follows the wall polyline vertices, so any hatch touching
                    // the room is picked up, not just hatches fully inside it.
                    SelectionFilter selectionFilter = new SelectionFilter(new TypedValue[] { new TypedValue((int)DxfCode.Start, "HATCH"), new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout") });
                    // Uses the editor of the active document, so it needs that document to be the
                    // one holding the wall polyline.
                    Autodesk.AutoCAD.EditorInput.PromptSelectionResult result = document.Editor.SelectCrossingPolygon(vertices, selectionFilter);

                    if (result.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                    {
                        return;
                    }
                    if (result.Value.Count > 0)
                    {
                        foreach (ObjectId objectId in result.Value.GetObjectIds())
                        {
                            var hatch = transaction.GetObject(objectId, OpenMode.ForRead) as Autodesk.AutoCAD.DatabaseServices.Hatch;

                            if (hatch != null)
                            {
                                // The hatch is cloned before conversion so the database object,
                                // opened for read, is not changed; zero-area results are not
                                // united.
                                var region = HatchToRegion(hatch.Clone() as Autodesk.AutoCAD.DatabaseServices.Hatch);
                                if (region.Area > 0)
                                {
                                    PreviouslyCovered.BooleanOperation(BooleanOperationType.BoolOperUnite, region);
                                }
                            }
                            hatch.Dispose();
                        }
                    }
                    transaction.Commit();
                }
                catch
                {
                    // Any failure in selection or conversion is rethrown as one general exception,
                    // and the original exception is not kept.
                    throw new System.Exception("PreviousColouredRegion exception");
                }

            }

        }
        /// <summary>
        /// Turns the hatch boundary curves into regions and unites them into the first one; a hatch
        /// with two separate loops gives two regions, merged here into one. The temporary curves
        /// and the merged extra regions are disposed.
        /// </summary>
        private static Region HatchToRegion(Autodesk.AutoCAD.DatabaseServices.Hatch hatch)
        {
            List<Autodesk.AutoCAD.DatabaseServices.Curve> list = HatchExtension.GetBoundary(hatch);
            Autodesk.AutoCAD.DatabaseServices.DBObjectCollection curves = new Autodesk.AutoCAD.DatabaseServices.DBObjectCollection();
            list.ForEach(c => curves.Add(c));
            Autodesk.AutoCAD.DatabaseServices.DBObjectCollection regions = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(curves);
            list.ForEach(c => c.Dispose());

            Region u = (Autodesk.AutoCAD.DatabaseServices.Region)regions[0];

            if (1 < regions.Count)
            {
                for (int i = 1; i < regions.Count; i++)
                {
                    u.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolOperUnite, (Autodesk.AutoCAD.DatabaseServices.Region)regions[i]);
                    regions[i].Dispose();
                }
            }
            return u;
        }

        #endregion

        #region SHADOW

        /// <summary>
        /// Each red mesh piece casts a shadow from the sprinkler Position over the PCA outline; the
        /// union is then clipped to the in-room PCA, and previously covered area and every soffit
        /// region are removed.
        /// </summary>
        protected void FindMeshShadow()
        {
            MeshShadow.Dispose();
            MeshShadow = new Region();

            foreach (Region r in MeshInPCA)
            {
                if (r.ColorIndex == (int)BASE_COLORS.RED)
                {
                    using (Region meshShadow = ShadowUtils.Calculate(r, Position, PCA.Polyline))
                    {
                        if (meshShadow.Area > 0)
                        {
                            MeshShadow.BooleanOperation(BooleanOperationType.BoolOperUnite, meshShadow);
                        }
                    }
                }
            }
            using (Region inRoomPcaClone = InRoomPCA.Clone() as Region)
            {
                MeshShadow.BooleanOperation(BooleanOperationType.BoolOperIntersect, inRoomPcaClone);
            }
            if (PreviouslyCovered != null && PreviouslyCovered.Area > 0)
            {
                using (Region previouslyCoveredClone = PreviouslyCovered.Clone() as Region)
                {
                    MeshShadow.BooleanOperation(BooleanOperationType.BoolOperSubtract, previouslyCoveredClone);
                }
            }
            foreach (SoffitStructure soffit in SoffitStructures)
            {
                using (Region soffitShadowRegion = soffit.Region.Clone() as Region)
                {
                    MeshShadow.BooleanOperation(BooleanOperationType.BoolOperSubtract, soffitShadowRegion);
                }
            }



        }


        /// <summary>
        /// Depends on MeshShadow and WallShadow being current, so it runs after FindMeshShadow and
        /// FindWallShadow.
        /// </summary>
        protected virtual void SetTotalShadowAndShadowInfo()
        {
            if (MeshShadow == null)
            {
                MeshShadow = new Region();
            }
            TotalShadow.Dispose();
            TotalShadow = MeshShadow.Clone() as Region;

            using (Region wallShadowClone = WallShadow.Clone() as Region)
            {
                TotalShadow.BooleanOperation(BooleanOperationType.BoolOperUnite, wallShadowClone);
            }

            // Colour is chosen from the raw area in drawing units before the conversion below.
            TotalShadow.ColorIndex = TotalShadow.Area > MaxShadow ? (int)BASE_COLORS.RED : (int)BASE_COLORS.GREEN;
            double actualArea = TotalShadow.Area;
            // The label reads "Wall & Soffit Shadow" only when the mesh shadow has area above
            // zero, otherwise "Wall Shadow".
            string soffitLabel = this.MeshShadow.Area > 0 ? " & Soffit" : string.Empty;
            string areaUnits;

            if (InputData.Unit == PelnoFen.Enums.Unit.METRIC)
            {
                areaUnits = "m²";
                // Metric drawings are taken as millimetres: 2,500,000 mm² / 1,000,000 gives 2.5
                // m².
                actualArea /= 1000000;
                actualArea = System.Math.Round(actualArea, 2);
            }
            else
            {
                areaUnits = "ft²";
                // Imperial drawings are taken as inches: 288 in² / 144 gives 2 ft².
                actualArea /= 144;
                actualArea = System.Math.Round(actualArea, 2);
            }
            ShadowInfo.Dispose();
            ShadowInfo = new DBText();
            // Colour index 0 is ByBlock in AutoCAD, so a shadow within the limit gets a text
            // colour that follows the block.
            ShadowInfo.ColorIndex = TotalShadow.ColorIndex == (int)BASE_COLORS.RED ? (int)BASE_COLORS.RED : 0;
            ShadowInfo.TextString = $"Wall{soffitLabel} Shadow: {actualArea} {areaUnits}";
            // Text height scales with the current view height; a viewsize of 700 gives a height of
            // 10.
            ShadowInfo.Height = ((double)Application.GetSystemVariable("viewsize") / 70);
            ShadowInfo.Position = Position;
        }

        #endregion
        #region OBJECT ZONE
        /// <summary>
        /// Checks one point against every object zone; flags, the object list and the block
        /// reference are reset first so results from an earlier position do not carry over.
        /// </summary>
        protected bool CalculateObjectZones(Point3d position)
        {

            IsInIntermediate = false;
            IsInRestricted = false;
            NSVObjects = new List<INSVObject>();
            BlockRef = OrdinaryBlockRef;
            bool IsDrawn = false;
            var allObjects = Design_Assistant.NSVObjects.NSVObjectCollection.GetInstance().TotalNSVObjects;
            if (allObjects is not null)
            {
                foreach (var item in allObjects)
                {

                    // One object can count as both restricted and intermediate, and then it is
                    // added to BRAVOTRAObjects twice; only a restricted hit makes the method return
                    // true.
                    if (item.Zone.RestrictedRegion.Area > 0 && Check.IsPointInside(item.Zone.RestrictedRegion, position))
                    {
                        IsInRestricted = true;
                        NSVObjects.Add(item);
                        IsDrawn = true;
                    }
                    if (item.Zone.IntermediateRegion is not null && item.Zone.IntermediateRegion.Area > 0 && Check.IsPointInside(item.Zone.IntermediateRegion, position))
                    {
                        IsInIntermediate = true;
                        NSVObjects.Add(item);
                    }


                }
            }

            return IsDrawn;
        }
        #endregion

        #endregion

        #region CUSTOM METHODS
        /// <summary>
        /// Shadow cast by the wall polyline from the sprinkler Position within the PCA outline; an
        /// empty shadow returns early with no colour set.
        /// </summary>
        protected void FindWallShadow()
        {
            if(!WallShadow.IsDisposed)
            {
                WallShadow.Dispose();
            }
            WallShadow = ShadowUtils.Calculate(WallPolyline, Position, PCA.Polyline);
            if(WallShadow.Area == 0)
            {
                return;
            }
            using (Region inRoomPCAClone = InRoomPCA.Clone() as Region)
            {
                WallShadow.BooleanOperation(BooleanOperationType.BoolOperIntersect, inRoomPCAClone);
            }
            // Previously covered area, red mesh pieces and soffit regions are subtracted so that
            // the same area is not also counted by mesh shadow or uncovered area.
            if (PreviouslyCovered != null && PreviouslyCovered.Area > 0)
            {
                using (Region previouslyCoveredClone = PreviouslyCovered.Clone() as Region)
                {
                    WallShadow.BooleanOperation(BooleanOperationType.BoolOperSubtract, previouslyCoveredClone);
                }
            }


            if (MeshInPCA is not null && MeshInPCA.Count > 0)
            {
                foreach (var mesh in MeshInPCA)
                {
                    if (mesh.ColorIndex == (int)BASE_COLORS.RED)
                    {
                        using (Region meshClone = mesh.Clone() as Region)
                        {
                            WallShadow.BooleanOperation(BooleanOperationType.BoolOperSubtract, meshClone);
                        }
                    }
                }
            }
            foreach (SoffitStructure soffit in SoffitStructures)
            {
                using (Region soffitShadowRegion = soffit.Region.Clone() as Region)
                {
                    WallShadow.BooleanOperation(BooleanOperationType.BoolOperSubtract, soffitShadowRegion);
                }
            }

            // Example: with MaxShadow 5, a wall shadow of 6 is red and one of exactly 5 is green.
            if(WallShadow.Area > MaxShadow)
            {
                WallShadow.ColorIndex = (int)BASE_COLORS.RED;
            }
            else
            {
                WallShadow.ColorIndex = (int)BASE_COLORS.GREEN;
            }

        }

        #endregion

        /// <summary>
        /// Releases the regions, text and block reference the class holds; derived overrides need
        /// to call this so these are released.
        /// </summary>
        public virtual void Dispose()
        {
            CoveredArea?.Dispose();
            OutOfRoomPCA?.Dispose();
            ShadowInfo?.Dispose();
            BlockRef?.Dispose();
            PreviouslyCovered?.Dispose();
            InRoomPCA?.Dispose();
            UncoveredArea?.Dispose();
            WallShadow?.Dispose();
            MeshShadow?.Dispose();
            TotalShadow?.Dispose();
            ShadowlessRegion?.Dispose();
        }
    }
}
