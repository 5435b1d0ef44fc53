/*
 * A Mesh is one region in a soffit analysis. It carries its region, name, type, segment and
 * boundary lists, the Soffit objects it belongs to, and lists of meshes that are obstructed by or
 * neighbour it. Neighbour tests are geometric: IsOrthogonalNeighbor looks for an identical
 * straight edge, and IsCornerNeighbor counts the intersection points of the two regions.
 * ParentInfo turns the governing parent Soffit into a label and a text of its NFPA section plus
 * the current distance. It also builds a DBText at the region's centroid, which the mesh owns and
 * replaces on each read.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;

using System;
using System.Collections.Generic;

namespace Design_Assistant
{
    public class Mesh
    {
        /// <summary>
        /// Taken when the Mesh is constructed, so it points to whichever document was active then.
        /// </summary>
        private Database _db = Application.DocumentManager.MdiActiveDocument.Database;
        public MeshType Type { get; set; }
        public List<Mesh> ObstructedMeshs { get; set; } = new List<Mesh>();
        public List<Mesh> OrthogonalNeighbors { get; set; } = new List<Mesh>();
        public List<Mesh> CornerNeighbors { get; set; } = new List<Mesh>();
        public Region Region { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Holds the text made by the last ParentInfo read. The next read disposes it, so an
        /// earlier returned DBText must not be used after a later read.
        /// </summary>
        private DBText _id { get; set; }
        public List<Line> WallSegments { get; set; } = new List<Line>();
        public List<Line> SoffitSegments { get; set; } = new List<Line>();
        public List<Line> VirtualSegments { get; set; } = new List<Line>();
        public List<Bound> Boundaries { get; set; } = new List<Bound>();

        /// <summary>
        /// Soffits this mesh belongs to; used to report the governing rule
        /// </summary>
        public List<Soffit> Parents { get; set; } = new List<Soffit>();
        public string ParentStructureName { get; set; }
        public bool IsColored { get; set; }
        public bool IsPreviouslyCovered { get; set; }
        /// <summary>
        /// Gives a result only for MeshType.True meshes with at least one parent; otherwise (null,
        /// null). Name must parse as an int or int.Parse throws. With ParentStructureName "S2" and
        /// Name "07" the key is "Soffit S2.7".
        /// </summary>
        public (Dictionary<string, string> parentInfo, DBText id) ParentInfo
        {
            get
            {
                if (Type == MeshType.True && Parents.Count > 0)
                {
                    int n = int.Parse(Name);
                    var id = $"{ParentStructureName}.{n}";
                    Soffit res = null;
                    // With several parents, the choice is made by FindMostImportantParrent. No
                    // candidate, or any exception it throws, yields (null, null).
                    if (Parents.Count >= 2)
                    {
                        try
                        {
                            res = FindMostImportantParrent();
                            if (res == null)
                            {
                                return (null, null);
                            }
                        }
                        catch
                        {
                            return (null, null);
                        }
                    }
                    else
                    {
                        res = Parents[0];
                    }
                    var txt = res.NFPAResult.NFPA_Section;
                    if (res.NFPAResult.RuleType == StandardUtils.RuleType.Sprinkler_To_Wall)
                    {
                        // For feet the distance is divided by 12 and shown in ft, so a distance of
                        // 30 is shown as 2.5 ft.
                        string unit = "mm";
                        int ratio = 1;
                        if (InputData.Unit == Unit.Ft)
                        {
                            ratio = 12;
                            unit = "ft";
                        }
                        txt += $"\nCurrent distance: {Math.Round(res.ActualDistanceToSprinkler / ratio, 1)} {unit}";
                    }
                    else if (res.NFPAResult.RuleType == StandardUtils.RuleType.Sprinkler_CentrelineColumn)
                    {
                        // No conversion here: in feet mode the stored value is shown with the unit
                        // "inch".
                        string unit = "mm";
                        if (InputData.Unit == Unit.Ft)
                        {
                            unit = "inch";
                        }
                        txt += $"\nCurrent distance: {Math.Round(res.ActualDistanceToSprinkler, 1)} {unit}";
                    }

                    var parentInfo = new Dictionary<string, string>() { { "Soffit " + id, txt } };
                    // The previous label is disposed before a new one is made, so only one DBText
                    // is held at a time.
                    _id?.Dispose();
                    _id = new DBText();
                    _id.TextString = "Soffit " + id;
                    _id.Position = RegionExtension.Centroid(Region);
                    // The height follows the current view: a viewsize of 600 gives text 10 units
                    // high.
                    _id.Height = (double)Application.GetSystemVariable("viewsize") / 60.0;
                    return (parentInfo, _id);
                }
                return (null, null);
            }
        }

        /// <summary>
        /// Chooose the parent with least value and non-zero distance to sprinkler, skipping regions with color index 4
        /// </summary>
        /// <returns></returns>
        private Soffit FindMostImportantParrent()
        {
            // Tracks the smallest AValue, not a distance, and strict comparison keeps the first
            // parent on ties. Returns null when every parent is skipped by colour index 4 or a
            // zero distance.
            double mindistance = double.MaxValue;
            Soffit res = null;
            foreach (var p in Parents)
            {
                if (p.Region.ColorIndex == 4)
                {
                    continue;
                }
                if (p.ActualDistanceToSprinkler == 0 ||
                    p.AValue >= mindistance)
                {
                    continue;
                }
                mindistance = p.AValue;
                res = p;
            }
            return res;
        }
        /// <summary>
        /// Explodes both regions and compares each straight edge of this one with each straight
        /// edge of the neighbour. It returns true on the first pair with equal end points in either
        /// direction. Arcs never count as shared edges.
        /// </summary>
        public bool IsOrthogonalNeighbor(Mesh neighbor)
        {
            if (neighbor == this)
            {
                return false;
            }

            using (var curves = new DBObjectCollection())
            {
                Region.Explode(curves);
                using (var neighborCurves = new DBObjectCollection())
                {
                    foreach (DBObject ndb in curves)
                    {
                        using ((ndb as Line) as DisposableWrapper)
                        {
                            // The neighbour's region is exploded again for every edge of this one.
                            // The collection is cleared first so that only the latest set is
                            // searched.
                            neighborCurves.Clear();
                            neighbor.Region.Explode(neighborCurves);
                            var line = ndb as Autodesk.AutoCAD.DatabaseServices.Line;
                            if (line == null)
                            {
                                continue;
                            }
                            var srt1 = line.StartPoint;
                            var ed1 = line.EndPoint;
                            foreach (DBObject cdb in neighborCurves)
                            {
                                using ((cdb as Autodesk.AutoCAD.DatabaseServices.Line) as DisposableWrapper)
                                {
                                    var nline = cdb as Autodesk.AutoCAD.DatabaseServices.Line;
                                    if (nline == null)
                                    {
                                        continue;
                                    }
                                    var srt2 = nline.StartPoint;
                                    var ed2 = nline.EndPoint;

                                    if (srt1 == srt2 && ed1 == ed2)
                                    {
                                        return true;
                                    }
                                    if (srt1 == ed2 && ed1 == srt2)
                                    {
                                        return true;
                                    }
                                }
                            }
                        }
                    }

                }
            }
            return false;
        }

        public bool IsCornerNeighbor(Mesh neighbor)
        {
            if (neighbor == this)
            {
                return false;
            }
            Point3dCollection p3d = new Point3dCollection();
            // Only an exact count of four intersection points between the two regions counts; any
            // other count, zero included, gives false.
            Region.IntersectWith(neighbor.Region, Intersect.OnBothOperands, p3d, IntPtr.Zero, IntPtr.Zero);
            if (p3d.Count == 4)
            {
                return true;
            }
            return false;
        }
        public List<Line> ObstructionLines { get; set; } = new List<Line>();
    }
}
