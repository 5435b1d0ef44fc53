/*
 * Sorts the overlap cells of a soffit structure into rule categories and stores each category as a
 * list. The constructor builds the cells from soffit overlaps, links each cell to its parent
 * soffits and neighbours, and classifies it by the lines its edges lie on and the structure
 * corners it contains. It then applies exception rules that overwrite some of those types. The
 * order of these steps matters because later rules read the types, neighbours and boundaries that
 * earlier steps set. Finally, it flags cornered cells whose coloured area touches them, using
 * hatches read from the active drawing.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Design_Assistant.Enums;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using MessageBox = System.Windows.Forms.MessageBox;
using Region = Autodesk.AutoCAD.DatabaseServices.Region;

namespace Design_Assistant
{
    /// <summary>
    /// Class for making meshes
    /// </summary>
    public class MeshCreator
    {
        #region indexers
        /// <summary>
        /// List of <see cref="Mesh"/> of which the <see cref="Design_Assistant.Enums.MeshType"/> is BaseMesh
        /// </summary>
        public List<Mesh> Basemesh { get; set; }

        /// <summary>
        /// All meshes in need of a sprinkler head
        /// </summary>
        public List<Mesh> TotalMesh { get; private set; }

        /// <summary>
        /// <see cref="Mesh"/> of which <see cref="Design_Assistant.Enums.MeshType"/> is True
        /// </summary>
        public List<Mesh> TrueMesh { get; set; } = new List<Mesh>();

        /// <summary>
        /// <see cref="Mesh"/>  of which <see cref="Design_Assistant.Enums.MeshType"/> is false
        /// </summary>
        public List<Mesh> FalseMesh { get; set; } = new List<Mesh>();

        /// <summary>
        /// <see cref="Mesh"/> of which <see cref="Design_Assistant.Enums.MeshType"/> is CorneredWall
        /// </summary>
        public List<Mesh> CorneredWall { get; set; } = new List<Mesh>();

        /// <summary>
        /// Meshes of which <see cref="Design_Assistant.Enums.MeshType"/> is CorneredSoffit
        /// </summary>
        public List<Mesh> CorneredSoffit { get; set; } = new List<Mesh>();
        /// <summary>
        /// Database of the document that is active when the object is built; the transaction-based
        /// methods below use it.
        /// </summary>
        private Database _db = Application.DocumentManager.MdiActiveDocument.Database;
        public List<Mesh> OrthogonalNeighbourDependent { get; set; } = new List<Mesh>();
        public List<Mesh> Isolated { get; set; } = new List<Mesh>();
        #endregion
        public MeshCreator(SoffitStructure soffitStructure, List<Soffit> totalSoffits, (Line socket, bool existence, Region region) baseLine)
        {
            // Each soffit that is not an orthogonal one is intersected with every orthogonal one, and
            // each overlap with positive area becomes one cell, so the cells are the parts of the
            // other soffits that lie under an orthogonal soffit.
            TotalMesh = CreateTotalMesh(totalSoffits);
            // Needs TotalMesh to be assigned already, because it walks the property rather than a
            // parameter.
            SetMeshParentNames(soffitStructure.Name);
            // Parents must be filled before the True/False/Isolate pass, which decides by parent
            // count; a cell overlapping a Column soffit becomes BaseMesh here and is skipped by
            // the classifying steps.
            WhoAreMySoffitParentsAndIdentifyBaseMesh(TotalMesh, soffitStructure);
            SetOrthoGonalNeighbors(TotalMesh);
            // Fills each cell's Boundaries, which the two cornered passes below read.
            DetermineTrueFalseIsolateMesh(TotalMesh, soffitStructure);
            DetermineCorneredWallMesh(TotalMesh, soffitStructure);
            // Runs after the wall-corner pass, so a cell holding both kinds of corner and no wall
            // or soffit edges ends up CorneredSoffit.
            DetermineCorneredSoffitMesh(TotalMesh, soffitStructure);
            SetCornerNeighbors(TotalMesh);
            // The filter needs corner neighbours, so it must follow SetCornerNeighbors; it changes
            // types in place and returns the same list.
            IMeshFilter meshFilter = new MeshExceptionRuleHandler(TotalMesh);
            TotalMesh = meshFilter.FilterMesh();
            ApplyRuleException1(TotalMesh);
            ApplyRuleException2(TotalMesh);
            // Runs last among the type changes, so it sees True types set by the exception rules.
            SetOrthoGonalNeighbourDependent(TotalMesh);


            // Each category list is a snapshot of the final types; the flagging below only sets
            // IsPreviouslyCovered and moves nothing between lists.
            TrueMesh = TotalMesh.Where(mesh => mesh.Type == MeshType.True).ToList();
            FalseMesh = TotalMesh.Where(mesh => mesh.Type == MeshType.False).ToList();
            Isolated = TotalMesh.Where(mesh => mesh.Type == MeshType.Isolate).ToList();
            CorneredSoffit = TotalMesh.Where(mesh => mesh.Type == MeshType.CorneredSoffit).ToList();
            CorneredWall = TotalMesh.Where(mesh => mesh.Type == MeshType.CorneredWall).ToList();
            Basemesh = TotalMesh.Where(mesh => mesh.Type == MeshType.BaseMesh).ToList();
            OrthogonalNeighbourDependent = TotalMesh.Where(mesh => mesh.Type == MeshType.OrthogonalNeighbourDependent).ToList();
            // Each call reselects the drawing's hatches once per cell pair checked, so the cost
            // grows with cornered cells times all cells.
            DeterminPreviouslyCoveredMesh(TotalMesh, CorneredSoffit);
            DeterminPreviouslyCoveredMesh(TotalMesh, CorneredWall);
        }
        /// <summary>
        /// this is used when mesh type is False or Isolate and the mesh has at least two orth. neighbors that are true types
        /// </summary>
        /// <param name="totalMesh"></param>
        private void SetOrthoGonalNeighbourDependent(List<Mesh> totalMesh)
        {
            // A cell only changes to OrthogonalNeighbourDependent here, which never adds True
            // neighbours, so the loop order does not affect the outcome.
            foreach (var mesh in totalMesh)
            {
                if (mesh.Type == MeshType.False || mesh.Type == MeshType.Isolate)
                {
                    if (TrueNeighbourCount(mesh) >= 2)
                        mesh.Type = MeshType.OrthogonalNeighbourDependent;
                }
            }
        }

        /// <summary>
        /// Counts orthogonal neighbours whose type is True; for example, neighbours True, False and
        /// True give 2.
        /// </summary>
        private int TrueNeighbourCount(Mesh mesh)
        {
            var ret = 0;
            foreach (var item in mesh.OrthogonalNeighbors)
            {
                if (item.Type == MeshType.True)
                    ret++;
            }
            return ret;
        }

        /// <summary>
        /// marks the cornered meshes that intersect a previously coloured region
        /// </summary>
        /// <param name="totalMesh"></param>
        /// <param name="corneredMesh"></param>
        private void DeterminPreviouslyCoveredMesh(List<Mesh> totalMesh,List<Mesh> corneredMesh)
        {
            // Stops scanning at the first cell whose coloured overlap touches the cornered cell,
            // since one match is enough to set the flag.
            foreach (var cornered in corneredMesh)
            {
                foreach (var mesh in totalMesh)
                {
                    if (IsMeshPreviouslyCovered(mesh,cornered))
                    {
                        cornered.IsPreviouslyCovered =  true;
                        break;
                    }

                }
            }
        }


        /// <summary>
        /// Builds one region from a hatch's boundary loops: each loop becomes a region, and every
        /// region after the first is united into the first and then disposed. It expects the
        /// boundary to yield at least one region, because it reads regions[0] directly.
        /// </summary>
        private static Autodesk.AutoCAD.DatabaseServices.Region HatchToRegion(Hatch hatch)
        {

            List<Curve> curves = HatchExtension.GetBoundary(hatch);
            DBObjectCollection collection = new DBObjectCollection();
            curves.ForEach(c =>
            {
                collection.Add(c);
            });
            DBObjectCollection regions = Region.CreateFromCurves(collection);
            curves.ForEach(c =>
            {
                c.Dispose();
            });

            Region region = (Region)regions[0];
            if (1 < regions.Count)
            {
                for (int i = 1; i < regions.Count; i++)
                {
                    region.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite,
                        (Region)regions[i]);

                    regions[i].Dispose();
                }
            }

            return region;

        }

        /// <summary>
        /// Returns the part of the cell covered by the first hatch on the filtered layer that
        /// overlaps it with positive area, or null when no such hatch exists or the selection
        /// fails.
        /// </summary>
        private Autodesk.AutoCAD.DatabaseServices.Region PreviousColouredRegion(Mesh mesh)
        {
            using Transaction transaction = _db.TransactionManager.StartTransaction();
            try
            {
                // Only hatches on the BRAVOTRALayout layer count as areas that were coloured
                // earlier.
                SelectionFilter selFilter = new SelectionFilter(new TypedValue[]
                {
                new TypedValue((int)DxfCode.Start, "HATCH"),
                new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout"),
                    });
                // SelectAll searches the whole drawing, so hatches anywhere on that layer are
                // tested, not only those near the cell.
                PromptSelectionResult psr = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(selFilter);
                if (psr.Status != PromptStatus.OK)
                    return null;
                if (psr.Value.Count > 0)
                {
                    foreach (ObjectId oid in psr.Value.GetObjectIds())
                    {
                        if (transaction.GetObject(oid, OpenMode.ForRead) is Hatch hatch)
                        {
                            Region hatchRegion = HatchToRegion(hatch.Clone() as Hatch);
                            // Each hatch is intersected with a fresh clone of the cell's region, so
                            // the boolean operation leaves the cell's own region unchanged.
                            Region region = mesh.Region.Clone() as Region;
                            region.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolIntersect, hatchRegion);
                            // Returns the first hatch that overlaps the cell with positive area.
                            if (region.Area > 0)
                            {
                                // The transaction only reads, so it is aborted instead of
                                // committed on both exit paths.
                                transaction.Abort();
                                return region;
                            }
                        }

                    }
                }
                transaction.Abort();
                return null;
            }
            catch
            {
                // Any failure inside, including a failed hatch conversion, is raised as a plain
                // Exception with this fixed message.
                throw new Exception("PreviousColouredRegion exception");
            }

        }
        /// <summary>
        /// True when the outline of the cell's coloured overlap has at least one intersection point
        /// with the cornered cell's region. A coloured area that only lies inside the cornered cell
        /// without crossing or touching its edges gives no points and returns false.
        /// </summary>
        private bool IsMeshPreviouslyCovered(Mesh mesh, Mesh corneredSoffit)
        {
            Region previousMeshRegion = PreviousColouredRegion(mesh);
            if (previousMeshRegion == null)
                return false;
            Point3dCollection intersections = new Point3dCollection();
            (previousMeshRegion.Clone() as Region).IntersectWith(corneredSoffit.Region, Intersect.OnBothOperands, intersections, IntPtr.Zero, IntPtr.Zero);
            if (intersections.Count > 0)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Tags every cell with the structure name; it reads the TotalMesh property, not a
        /// parameter.
        /// </summary>
        public void SetMeshParentNames(string name)
        {
            foreach (var item in TotalMesh)
            {
                item.ParentStructureName = name;
            }
        }

        /// <summary>
        /// For each soffit corner, a non-BaseMesh cell that contains it and has no Wall boundary
        /// becomes CorneredSoffit, even if it was True.
        /// </summary>
        private void DetermineCorneredSoffitMesh(List<Mesh> totalMesh, SoffitStructure soffitStructure)
        {
            var db = Application.DocumentManager.MdiActiveDocument.Database;
            foreach (Point3d corner in soffitStructure.SoffitCorners)
            {
                foreach (Mesh mesh in totalMesh)
                {
                    if (mesh.Type != MeshType.BaseMesh)
                    {
                        if (Check.IsPointInside(mesh.Region, corner))
                        {
                            var condition = false;
                            foreach (var item in mesh.Boundaries)
                            {
                                if (item.Type == MeshComponent.Wall)
                                {
                                    condition = true;
                                    break;
                                }
                            }
                            if (!condition)
                                mesh.Type = MeshType.CorneredSoffit;
                        }
                    }
                }

            }

        }

        /// <summary>
        /// A CorneredSoffit cell with fewer than two True orthogonal neighbours becomes True. Cells
        /// are updated during the loop, so a cell turned True earlier counts as a True neighbour
        /// for cells checked later.
        /// </summary>
        private void ApplyRuleException1(List<Mesh> totalMesh)
        {
            var corneredSoffitsSidedWithWall = new List<Mesh>();

            foreach (var mesh in totalMesh)
            {
                if (mesh.Type == MeshType.CorneredSoffit && mesh.Type != MeshType.BaseMesh)
                {
                    int count = 0;
                    foreach (var item in mesh.OrthogonalNeighbors)
                    {
                        if (item.Type is MeshType.True)
                            count++;
                    }
                    if (count < 2)
                    {
                        mesh.Type = MeshType.True;
                        corneredSoffitsSidedWithWall.Add(mesh);
                    }
                }
            }


        }

        /// <summary>
        /// For each pair of CorneredWall cells that are orthogonal neighbours, the one with fewer
        /// corner plus orthogonal neighbours becomes Isolate. For example, counts of 3 and 5
        /// isolate the first cell, while a tie shows a message and changes neither.
        /// </summary>
        private void ApplyRuleException2(List<Mesh> totalMesh)
        {
            var changedList = new List<Mesh>();
            // compare[0] is the neighbour and compare[1] the cell being visited, as the pair is
            // built below.
            void ChoseWhichToChange(List<Mesh> compare)
            {
                var firstNeighbours = new List<Mesh>();
                firstNeighbours.AddRange(compare[0].CornerNeighbors);
                firstNeighbours.AddRange(compare[0].OrthogonalNeighbors);
                var secondNeighbours = new List<Mesh>();
                secondNeighbours.AddRange(compare[1].CornerNeighbors);
                secondNeighbours.AddRange(compare[1].OrthogonalNeighbors);
                if (firstNeighbours.Count < secondNeighbours.Count)
                {
                    compare[0].Type = MeshType.Isolate;
                    changedList.Add(compare[0]);
                }
                if (firstNeighbours.Count > secondNeighbours.Count)
                {
                    compare[1].Type = MeshType.Isolate;
                    changedList.Add(compare[1]);
                }
                else if (firstNeighbours.Count == secondNeighbours.Count)
                {
                    // On a tie, neither cell's type changes; the message box blocks until the user
                    // dismisses it.
                    MessageBox.Show("two neighbors with same number of neighbors");
                }
            }

            foreach (var mesh in totalMesh)
            {
                if (mesh.Type != MeshType.BaseMesh)
                {
                    if (mesh.Type == MeshType.CorneredWall)
                    {
                        // A cell already isolated by an earlier pair is not used as the visiting
                        // cell again.
                        if (!changedList.Contains(mesh))
                        {
                            var twoSideOfWall = new List<Mesh>();
                            foreach (var item in mesh.OrthogonalNeighbors)
                            {
                                // The pair list is cleared for each CorneredWall neighbour, so
                                // each pair is decided on its own.
                                if (item.Type is MeshType.CorneredWall)
                                {
                                    twoSideOfWall.Clear();
                                    twoSideOfWall.Add(item);
                                    twoSideOfWall.Add(mesh);
                                    ChoseWhichToChange(twoSideOfWall);
                                }
                            }
                        }

                    }
                }
            }
        }

        /// <summary>
        /// For each wall corner, a non-BaseMesh cell that contains it and has no Soffit boundary
        /// becomes CorneredWall.
        /// </summary>
        private void DetermineCorneredWallMesh(List<Mesh> totalMesh, SoffitStructure soffitStructure)
        {
            foreach (Point3d corner in soffitStructure.WallCorners)
            {
                foreach (Mesh mesh in totalMesh)
                {
                    if (mesh.Type != MeshType.BaseMesh)
                    {
                        if (Check.IsPointInside(mesh.Region, corner))
                        {
                            var condition = false;
                            foreach (var item in mesh.Boundaries)
                            {
                                if (item.Type == MeshComponent.Soffit)
                                {
                                    condition = true;
                                    break;
                                }
                            }
                            if (!condition)
                                mesh.Type = MeshType.CorneredWall;
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Turns highlighting of a line entity on or off and then flushes graphics and refreshes
        /// the screen, so the change shows at once.
        /// </summary>
        public void Highlight(ObjectId id, bool condition)
        {
            using (OpenCloseTransaction octr = _db.TransactionManager.StartOpenCloseTransaction())
            {
                Line line = octr.GetObject(id, OpenMode.ForWrite) as Line;
                if (condition)
                {
                    line.Highlight();
                }
                else
                {
                    line.Unhighlight();
                }
                _db.TransactionManager.QueueForGraphicsFlush();
                Application.DocumentManager.GetDocument(_db).Editor.UpdateScreen();
            }
        }

        /// <summary>
        /// The first pass records how each edge is classified and marks any cell with a soffit edge
        /// True. The second pass types the remaining cells by how many soffits they overlap: two
        /// gives False and one gives Isolate.
        /// </summary>
        private void DetermineTrueFalseIsolateMesh(List<Mesh> totalMeshs, SoffitStructure soffitStructure)
        {
            foreach (var mesh in totalMeshs)
            {
                if (mesh.Type != MeshType.BaseMesh)
                {
                    // Explode splits the region outline into its edge curves; the loop below casts
                    // each to Line, so cell outlines are expected to be straight-sided.
                    DBObjectCollection collection = new DBObjectCollection();
                    mesh.Region.Explode(collection);
                    foreach (Line item in collection)
                    {
                        MeshComponent boundaryType = DetermineMeshBoundaryType(soffitStructure, item);
                        switch (boundaryType)
                        {
                            case MeshComponent.Soffit: mesh.SoffitSegments.Add(item); mesh.Type = MeshType.True; break;
                            case MeshComponent.Wall: mesh.WallSegments.Add(item); break;
                            case MeshComponent.HasSideOnBoth: mesh.VirtualSegments.Add(item); break;
                        }
                        mesh.Boundaries.Add( new Bound() { Line = item, Type = boundaryType });
                    }

                }
            }
            // A cell whose parent count is neither one nor two is left with its current type.
            foreach (var mesh in totalMeshs)
            {
                if (mesh.Type != MeshType.True && mesh.Type != MeshType.BaseMesh)
                {
                    if (mesh.Parents.Count == 2)
                    {
                        mesh.Type = MeshType.False;
                    }
                    else if (mesh.Parents.Count == 1)
                    {
                        mesh.Type = MeshType.Isolate;
                    }
                }
            }

        }

        /// <summary>
        /// Corner neighbours are whatever IsCornerNeighbor accepts among all cells, in list order.
        /// </summary>
        private void SetCornerNeighbors(List<Mesh> totalMeshs)
        {
            foreach (var mesh in totalMeshs)
            {
                // The loop stops once the count exceeds the limit of four corner neighbours.
                int count = 4;
                foreach (var item in totalMeshs)
                {
                    if (mesh.CornerNeighbors.Count > count)
                        break;
                    if (mesh.IsCornerNeighbor(item))
                    {
                        mesh.CornerNeighbors.Add(item);
                    }
                }
            }
        }
        private void SetOrthoGonalNeighbors(List<Mesh> totalMeshs)
        {
            foreach (var mesh in totalMeshs)
            {
                // The limit is four minus the cell's recorded wall and soffit edges. For example,
                // one wall and one soffit edge give 2, and neighbours are added until the count
                // exceeds 2, which allows up to 3.
                var countOrtho = 4 - mesh.WallSegments.Count - mesh.SoffitSegments.Count;
                foreach (var item in totalMeshs)
                {
                    if (mesh.OrthogonalNeighbors.Count > countOrtho)
                        break;
                    if (mesh.IsOrthogonalNeighbor(item))
                        mesh.OrthogonalNeighbors.Add(item);
                }
            }
        }

        /// <summary>
        /// Intersects clones of the cell and each soffit region, so neither original is changed;
        /// the clones are disposed after each test.
        /// </summary>
        private void WhoAreMySoffitParentsAndIdentifyBaseMesh(List<Mesh> totalMeshs, SoffitStructure soffitStructure)
        {
            foreach (var mesh in totalMeshs)
            {
                foreach (var item in soffitStructure.Soffits)
                {
                    using (var intersection = mesh.Region.Clone() as Region)
                    {
                        using (var region = item.Region.Clone() as Region)
                            intersection.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolIntersect, region);
                        if (intersection.Area > 0)
                        {
                            mesh.Parents.Add(item);
                            if (item.Type is ObstructionType.Column)
                            {
                                mesh.Type = MeshType.BaseMesh;
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// checks if the <paramref name="meshBoundary"/> belongs to the <see cref="SoffitStructure.FaceLines"/> ie <see cref="Design_Assistant.Enums.MeshComponent.Soffit"/>,
        /// to <see cref="SoffitStructure.WallLines"/> ie <see cref="Design_Assistant.Enums.MeshComponent.Wall"/>, or no side on both sides
        /// </summary>
        /// <param name="soffitStructure"></param>
        /// <param name="meshBoundary"></param>
        /// <returns></returns>
        private MeshComponent DetermineMeshBoundaryType(SoffitStructure soffitStructure, Line meshBoundary)
        {
            Point3d start = meshBoundary.StartPoint;
            Point3d end = meshBoundary.EndPoint;
            // Face lines are tested before wall lines, so an edge that lies on both is classed as
            // Soffit.
            foreach (Line soffit in soffitStructure.FaceLines)
            {
                bool pt1 = Check.IsPointOnLine(start, soffit);
                bool pt2 = Check.IsPointOnLine(end, soffit);
                if (pt1 && pt2)
                {
                    return MeshComponent.Soffit;
                }
                continue;
            }
            // An edge counts as a wall edge only when both of its endpoints lie on the same wall
            // line.
            foreach (Line wall in soffitStructure.WallLines)
            {
                bool pt1 = Check.IsPointOnLine(start, wall);
                bool pt2 = Check.IsPointOnLine(end, wall);
                if (pt1 && pt2)
                {
                    return MeshComponent.Wall;
                }
                continue;
            }
            // The edge lies on no face or wall line, so there is a cell on both sides of it.
            return  MeshComponent.HasSideOnBoth;
        }
        /// <summary>
        /// Creates a mesh from each overlap of an orthogonal soffit (the first pass) with the other soffits
        /// </summary>
        /// <param name="totalSoffits"></param>
        /// <returns></returns>
        private List<Mesh> CreateTotalMesh(List<Soffit> totalSoffits)
        {
            var totalMesh = new List<Mesh>();
            // Cell names are a running count across all pairs, so they are unique within one call
            // and start at "1".
            int i = 0;
            foreach (var mainSoffit in totalSoffits)
            {
                if (mainSoffit.Type == ObstructionType.OrthogonalNeighbourDependentSoffit)
                {
                    foreach (var subSoffit in totalSoffits)
                    {
                        if (subSoffit.Type != ObstructionType.OrthogonalNeighbourDependentSoffit)
                        {
                            // The sub-soffit clone becomes the cell's region when the overlap has
                            // area, while the main-soffit clone is disposed after clipping. For
                            // example, two OrthogonalNeighbourDependentSoffit soffits and three
                            // other soffits give up to six cells.
                            var n = subSoffit.Region.Clone() as Autodesk.AutoCAD.DatabaseServices.Region;
                            using (var clip = mainSoffit.Region.Clone() as Autodesk.AutoCAD.DatabaseServices.Region)
                                n.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolIntersect, clip);
                            if (n.Area > 0)
                            {
                                i++;
                                Mesh mesh = new Mesh
                                {
                                    Name = i.ToString(),
                                    Region = n
                                };
                                totalMesh.Add(mesh);
                            }
                        }

                    }
                }
            }
            return totalMesh;

        }
    }
}
