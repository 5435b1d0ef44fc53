/*
 * Holds one shared set of the beams, columns and walls in the current run, created on first
 * GetInstance call and emptied with Clear. Beams read the walls during construction, so walls must
 * be added before beams are built. The PCA queries share one test. An element is selected when its
 * polyline crosses the PCA region. It is also selected when the polyline has no crossing but its
 * start point lies inside the region, which covers elements wholly inside.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using NSVLibUtils;
using static ShadowCalculator.PCA;
using ShadowCalculator;

namespace AutomaticBeamRule.Models
{
    class Obstructions
    {
        /// <summary>
        /// Only GetInstance creates the object, since the constructor is private.
        /// </summary>
        private static Obstructions _instance { get; set; }
        public List<Beam> Beams { get; } = new List<Beam>();
        public List<Column> Columns { get; } = new List<Column>();
        public List<Wall> Walls { get; } = new List<Wall>();
        private Obstructions()
        {
        }
        public static Obstructions GetInstance()
        {
            if (_instance == null) _instance = new Obstructions();
            return _instance;
        }
        public void AddBeams(List<Beam> beams)
        {
            // A null list is ignored; duplicates are not filtered, so adding the same beam twice
            // lists it twice.
            if (beams != null)
                Beams.AddRange(beams);
        }
        public void AddColumns(List<Column> columns)
        {
            if (columns != null)
                Columns.AddRange(columns);
        }
        public void AddWalls(params Wall[] walls)
        {
            foreach (var item in walls)
            {
                Walls.Add(item);
            }
        }
        public List<Beam> GetBeamsInPCA(PCA pca)
        {
            var result = new List<Beam>();
            // Reads _instance rather than this; they are the same object, since only one instance
            // can exist.
            foreach (var beam in _instance.Beams)
            {
                var intersectionPoints = new Point3dCollection();
                // Beams are tested by their full outline, so a beam whose centre line stays
                // outside but whose edge reaches into the PCA is still included.
                var beampoly = beam._beamPolyline;
                beampoly.IntersectWith(pca.Region, Intersect.OnBothOperands, intersectionPoints, System.IntPtr.Zero, System.IntPtr.Zero);
                if (intersectionPoints.Count > 0)
                {
                    result.Add(beam);

                }
                else if (Check.IsPointInside(pca.Region, beampoly.StartPoint))
                {
                    result.Add(beam);
                }
            }
            return result;
        }
        public List<Column> GetColumnsInPCA(PCA pca)
        {
            var result = new List<Column>();
            foreach (var column in _instance.Columns)
            {
                var intersectionPoints = new Point3dCollection();
                // Columns and walls are tested by their centre polyline only, unlike beams.
                var columnpoly = column.CenterPolyline;
                columnpoly.IntersectWith(pca.Region, Intersect.OnBothOperands, intersectionPoints, System.IntPtr.Zero, System.IntPtr.Zero);
                if (intersectionPoints.Count > 0)
                {
                    result.Add(column);

                }
                else if (Check.IsPointInside(pca.Region, columnpoly.StartPoint))
                {
                    result.Add(column);
                }
            }
            return result;
        }
        public List<Wall> GetIntersectingWallsWithPCA(PCA pca)
        {
            var result = new List<Wall>();
            foreach (var wall in _instance.Walls)
            {
                var intersectionPoints = new Point3dCollection();
                var wallpoly = wall.CenterPolyline;
                wallpoly.IntersectWith(pca.Region, Intersect.OnBothOperands, intersectionPoints, System.IntPtr.Zero, System.IntPtr.Zero);
                if (intersectionPoints.Count > 0)
                {
                    result.Add(wall);

                }
                else if (Check.IsPointInside(pca.Region, wallpoly.StartPoint))
                {
                    result.Add(wall);
                }
            }
            return result;
        }
        public void Clear()
        {
            // The lists are cleared in place, so lists already handed out by the Beams, Columns
            // and Walls properties become empty too.
            _instance.Beams.Clear();
            _instance.Columns.Clear();
            _instance.Walls.Clear();
        }
    }
}
