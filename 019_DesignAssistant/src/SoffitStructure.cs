/*
 * Holds one soffit structure: a wall segment, the soffit polyline and a complete outline whose
 * region bounds it. It also holds lists of meshes sorted by kind and the soffits built on it. The
 * constructor splits the polylines into lines and finds corners where tiny pieces around interior
 * vertices lie inside the region. Given a sprinkler, DetermineDependentTrueMesh moves meshes
 * between TrueMesh and DependentTrue by testing sight lines against other meshes. SetMeshColors
 * then colors each list in a fixed order, since later steps read colors that earlier steps or the
 * soffits set.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;


namespace Design_Assistant
{
    public class SoffitStructure : IDisposable
    {
        public Polyline WallPolyline { get; set; }
        public Polyline CompletePolyline { get; set; }
        public Region Region { get; set; }

        public Polyline SoffitPolyline { get; set; }
        /// <summary>
        /// Refilled by FindWallCorners, which clears it on each call; SoffitCorners works the same
        /// way.
        /// </summary>
        public Point3dCollection WallCorners { get; set; } = new Point3dCollection();
        public Point3dCollection SoffitCorners { get; set; } = new Point3dCollection();
        /// <summary>
        /// Every mesh; sight-line tests check each entry except the mesh itself and base meshes.
        /// </summary>
        public List<Mesh> TotalMesh { get; set; } = new List<Mesh>();
        public List<Mesh> TrueMesh { get; set; } = new List<Mesh>();
        public List<Mesh> FalseMesh { get; set; } = new List<Mesh>();
        /// <summary>
        /// Has no initializer, so it can be null; SetBaseMeshColor skips it then.
        /// </summary>
        public List<Mesh> BaseMesh { get; set; }
        /// <summary>
        /// True when the soffit polyline is closed.
        /// </summary>
        public bool Inscribed { get; set; }
        public List<Mesh> CorneredWall { get; set; } = new List<Mesh>();
        public List<Mesh> CorneredSoffit { get; set; } = new List<Mesh>();
        public List<Mesh> DependentTrue { get; set; } = new List<Mesh>();
        public List<Mesh> Isolated { get; set; } = new List<Mesh>();
        public List<Mesh> OrthogonalNeighbourDependent { get; set; } = new List<Mesh>();
        public List<Soffit> Soffits { get; set; } = new List<Soffit>();
        public string Name { get; set; }
        public List<Line> FaceLines { get; private set; }
        public List<Line> WallLines { get; private set; }
        private Database _db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

        /// <summary>
        /// Region is assigned before the corner searches, which test their probe lines against it.
        /// </summary>
        public SoffitStructure(Polyline wallSegment, Polyline soffitPolyline, Polyline completePolyline, string name)
        {
            FaceLines = SplitPolyLineToListOfLines(soffitPolyline);
            WallLines = SplitPolyLineToListOfLines(wallSegment);

            Inscribed = soffitPolyline.Closed;

            WallPolyline = wallSegment;
            SoffitPolyline = soffitPolyline;
            CompletePolyline = completePolyline;
            Region = completePolyline.ToRegion();
            Name = name;

            FindWallCorners();
            FindSoffitCorners();
        }

        /// <summary>
        /// Makes one line per consecutive vertex pair, NumberOfVertices − 1 in all; four vertices
        /// give three lines. A closed polyline's closing segment is not included.
        /// </summary>
        private List<Line> SplitPolyLineToListOfLines(Polyline polyline)
        {
            var lineList = new List<Line>();

            for (int i = 0; i < polyline.NumberOfVertices - 1; i++)
            {
                LineSegment3d lineSegment = polyline.GetLineSegmentAt(i);
                lineList.Add(new Line(lineSegment.StartPoint, lineSegment.EndPoint));
            }
            return lineList;
        }

        public void SetMeshColors()
        {
            SetTrueMeshColor();
            SetFalseMeshColor();
            SetIsolatedMeshColor();
            // Runs after true, false and isolated meshes, so blockers of those kinds already carry
            // their colors when read here.
            setDependentTrueColor();
            SetOrthogonalNeighbourDependentColor();
            SetCSMeshColor();
            SetCWMeshColor();
            SetBaseMeshColor();
        }

        /// <summary>
        /// A mesh gets 150 when at least two orthogonal neighbours of type True already have 150,
        /// else 240; neighbours of other types are ignored.
        /// </summary>
        private void SetOrthogonalNeighbourDependentColor()
        {
            foreach (var mesh in OrthogonalNeighbourDependent)
            {
                var count = 0;
                foreach (var neighbour in mesh.OrthogonalNeighbors)
                {
                    if (neighbour.Type != MeshType.True)
                    {
                        continue;
                    }

                    if (neighbour.Region.ColorIndex == 150)
                    {
                        count++;
                    }
                }

                if (count >= 2)
                {
                    mesh.Region.ColorIndex = 150;
                }
                else
                {
                    mesh.Region.ColorIndex = 240;
                }
            }

        }

        /// <summary>
        /// Copies the first parent's color, so every base mesh needs at least one parent.
        /// </summary>
        private void SetBaseMeshColor()
        {
            if (BaseMesh != null)
            {
                foreach (var mesh in BaseMesh)
                {
                    mesh.Region.ColorIndex = mesh.Parents[0].Region.ColorIndex;
                }

            }
        }

        /// <summary>
        /// No parents gives 150; otherwise a first parent with 150 passes 150 on, and any other
        /// color gives 240.
        /// </summary>
        private void SetIsolatedMeshColor()
        {
            foreach (var mesh in Isolated)
            {
                mesh.IsColored = true;
                if (mesh.Parents.Count == 0)
                {
                    mesh.Region.ColorIndex = 150;
                }
                else if (mesh.Parents[0].Region.ColorIndex == 150)
                {
                    mesh.Region.ColorIndex = 150;
                }
                else
                {
                    mesh.Region.ColorIndex = 240;
                }


            }
        }

        /// <summary>
        /// Tests each interior vertex, skipping the first and last, with a tiny line from parameter
        /// i − 0.0001 to i + 0.0001. The vertex counts as a corner when that line lies completely
        /// inside Region. Five vertices means vertices 1 to 3 are tested.
        /// </summary>
        public void FindWallCorners()
        {
            WallCorners.Clear();
            for (var i = 1; i <= WallPolyline.NumberOfVertices - 2; i++)
            {
                var pointmin = WallPolyline.GetPointAtParameter(i - 0.0001);
                var pointmax = WallPolyline.GetPointAtParameter(i + 0.0001);
                using (var testLine = new Line(pointmin, pointmax))
                {
                    if (Check.IsLineCompletelyInside(testLine, Region) == true)
                    {
                        WallCorners.Add(WallPolyline.GetPoint3dAt(i));
                    }
                }
            }
        }

        /// <summary>
        /// Same test applied to the soffit polyline's interior vertices.
        /// </summary>
        public void FindSoffitCorners()
        {
            SoffitCorners.Clear();
            for (var i = 1; i <= SoffitPolyline.NumberOfVertices - 2; i++)
            {
                var pointmin = SoffitPolyline.GetPointAtParameter(i - 0.0001);
                var pointmax = SoffitPolyline.GetPointAtParameter(i + 0.0001);
                using (var testLine = new Line(pointmin, pointmax))
                {
                    if (Check.IsLineCompletelyInside(testLine, Region) == true)
                    {
                        SoffitCorners.Add(SoffitPolyline.GetPoint3dAt(i));
                    }
                }
            }
        }

        /// <summary>
        /// Starts at 240 and drops to 150 if any parent has 150. It returns to 240 if any blocking
        /// mesh has 240, so one such blocker outweighs the parents.
        /// </summary>
        private void setDependentTrueColor()
        {
            foreach (var mesh in DependentTrue)
            {
                mesh.Region.ColorIndex = 240;

                foreach (var parentSoffit in mesh.Parents)
                {
                    if (parentSoffit.Region.ColorIndex == 150)
                    {
                        mesh.Region.ColorIndex = 150;
                        break;
                    }
                }
                foreach (var obstructionMesh in mesh.ObstructedMeshs)
                {
                    if (obstructionMesh.Region.ColorIndex == 240)
                    {
                        mesh.Region.ColorIndex = 240;
                        break;
                    }
                }
                mesh.IsColored = true;
            }
        }
        /// <summary>
        /// 240 only when no parent has 150 and the mesh is not previously covered; otherwise 150.
        /// </summary>
        private void SetTrueMeshColor()
        {
            foreach (var mesh in TrueMesh)
            {
                bool true2 = true;
                foreach (var parentSoffit in mesh.Parents)
                {
                    if (parentSoffit.Region.ColorIndex == 150)
                    {
                        true2 = false;
                        break;
                    }
                }
                if (true2 == true && mesh.IsPreviouslyCovered == false)
                {
                    mesh.Region.ColorIndex = 240;
                }
                else
                {
                    mesh.Region.ColorIndex = 150;
                }
                mesh.IsColored = true;
            }


        }

        /// <summary>
        /// Same rule as SetTrueMeshColor, applied to FalseMesh.
        /// </summary>
        private void SetFalseMeshColor()
        {
            foreach (var mesh in FalseMesh)
            {
                bool true2 = true;
                foreach (var parentSoffit in mesh.Parents)
                {
                    if (parentSoffit.Region.ColorIndex == 150)
                    {
                        true2 = false;
                        break;
                    }
                }
                if (true2 == true && mesh.IsPreviouslyCovered == false)
                {
                    mesh.Region.ColorIndex = 240;
                }
                else
                {
                    mesh.Region.ColorIndex = 150;
                }
                mesh.IsColored = true;
            }


        }

        /// <summary>
        /// Previously covered counts as one, and each orthogonal neighbour with 150 adds one.
        /// Example: covered plus one such neighbour makes 2 and gives 150, while one such neighbour
        /// alone gives 240.
        /// </summary>
        private void SetCSMeshColor()
        {
            foreach (var mesh in CorneredSoffit)
            {
                var count = 0;
                if (mesh.IsPreviouslyCovered == true)
                {
                    count = 1;
                }

                foreach (var orthogonalNeighbour in mesh.OrthogonalNeighbors)
                {
                    if (orthogonalNeighbour.Region.ColorIndex == 150)
                    {
                        count++;
                    }
                }

                if (count < 2)
                {
                    mesh.Region.ColorIndex = 240;
                }
                else
                {
                    mesh.Region.ColorIndex = 150;
                }
            }

        }

        /// <summary>
        /// Same counting as SetCSMeshColor, for wall-cornered meshes.
        /// </summary>
        private void SetCWMeshColor()
        {
            foreach (var mesh in CorneredWall)
            {
                var count = 0;
                if (mesh.IsPreviouslyCovered == true)
                {
                    count = 1;
                }
                foreach (var orthogonalNeighbour in mesh.OrthogonalNeighbors)
                {
                    if (orthogonalNeighbour.Region.ColorIndex == 150)
                    {
                        count++;
                    }
                }

                if (count < 2)
                {
                    mesh.Region.ColorIndex = 240;
                }
                else
                {
                    mesh.Region.ColorIndex = 150;
                }
            }
        }

        /// <summary>
        /// Pools TrueMesh and DependentTrue, clears both, then reclassifies each mesh. From the
        /// sprinkler, a line runs to each end of every soffit segment of the mesh. Any other
        /// non-base mesh that blocks either line is recorded. One or more blockers make the mesh
        /// DependentTrue; none make it True.
        /// </summary>
        public void DetermineDependentTrueMesh(Point3d sprinklerPosition)
        {
            var totalList = new List<Mesh>();
            totalList.AddRange(TrueMesh);
            totalList.AddRange(DependentTrue);
            TrueMesh.Clear();
            DependentTrue.Clear();

            

            foreach (var mesh in totalList)
            {
                // Cleared so results from an earlier sprinkler position don't carry over.
                mesh.ObstructedMeshs.Clear();
                mesh.ObstructionLines.Clear();

                foreach (var line in mesh.SoffitSegments)
                {
                    var lineTemp = new Line(sprinklerPosition, line.StartPoint);

                    var lineTemp2 = new Line(sprinklerPosition, line.EndPoint);

                    foreach (var potentialObstruction in TotalMesh)
                    {
                        if (potentialObstruction != mesh)
                        {
                            if (potentialObstruction.Type != MeshType.BaseMesh)
                            {
                                var obstruction = false;
                                (var obstruction1, var obsline1) = CheckObstruction(potentialObstruction, lineTemp);
                                if (obstruction1 == true)
                                {
                                    obstruction = true;
                                }
                                else
                                {
                                    (obstruction1, obsline1) = CheckObstruction(potentialObstruction, lineTemp2);
                                }

                                if (obstruction1 == true)
                                {
                                    obstruction = true;
                                }
                                if (obstruction == true)
                                {
                                    mesh.ObstructionLines.Add(obsline1);
                                    // A mesh that blocks several segments is added once per
                                    // segment, so ObstructedMeshs can hold the same mesh more than
                                    // once.
                                    mesh.ObstructedMeshs.Add(potentialObstruction);
                                }
                            }
                        }
                    }
                }

                if (mesh.ObstructedMeshs.Count > 0)
                {
                    mesh.Type = MeshType.DependentTrue;
                    DependentTrue.Add(mesh);
                }
                else
                {
                    mesh.Type = MeshType.True;
                    DependentTrue.Remove(mesh);
                    TrueMesh.Add(mesh);
                }

            }



        }

        /// <summary>
        /// Returns true when the line meets the mesh region and none of the hit points equals, by
        /// ==, a start or end point of the mesh's boundary lines. A hit exactly on such a point
        /// returns false at once. The line is returned unchanged.
        /// </summary>
        internal static (bool, Line) CheckObstruction(Mesh potentialObstruction, Line l)
        {
            Point3dCollection intersections = new Point3dCollection();
            l.IntersectWith(potentialObstruction.Region, Intersect.OnBothOperands, intersections, IntPtr.Zero, IntPtr.Zero);

            if (intersections.Count > 0)
            {
                foreach (Point3d p in intersections)
                {
                    foreach (var boundary in potentialObstruction.Boundaries)
                    {
                        var potentialObsLine = boundary.Line;

                        if (potentialObsLine.StartPoint == p || potentialObsLine.EndPoint == p)
                        {
                            return (false, l);

                        }
                    }
                }
                return (true, l);
            }
            return (false, l);
        }

        public void Dispose()
        { }


    }
}
