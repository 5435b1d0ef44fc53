using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using GardaVik.WallSoffit;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using PelnoFen;
using System;

namespace DefineLayout
{
    /// <summary>
    /// Class to manage Wall and soffit polylines and regins and their structures
    /// </summary>
    public class RoomWalls
    {
        Database _db;
        public Polyline WallPolyline { get; private set; }
        public Region WallRegion { get; private set; }
        public PromptStatus Status { get; private set; }
        Document _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;

        /// <summary>
        /// This asks the user for a wall. If the definer asks for the form, Status is Modeless and
        /// WallRegion stays null.
        /// </summary>
        public RoomWalls()
        {
            WallDefiner wackwallDefiner = new WallDefiner(InputData.Unit, true);
            WallPolyline = wackwallDefiner.DefineAlignedWall(true);
            if (wackwallDefiner.ShowForm)
            {
                Status = PromptStatus.Modeless;
                return;
            }
            // No wall comes back when the first corner is cancelled.
            if (WallPolyline == null) { Status = PromptStatus.Cancel; return; }
            // Status is Error only when the wall outline cannot be turned into a region.
            WallRegion = WallPolyline.ToRegion();
            if (WallRegion == null)
            {
                Status = PromptStatus.Error;
                return;
            }
            Status = PromptStatus.OK;
        }
        /// <summary>
        /// This constructor leaves Status at its default value.
        /// </summary>
        public RoomWalls(Polyline wallPolyline)//Create RoomWalls from existing polyline in the drawing.
        {
            WallPolyline = wallPolyline;
            try
            {
                WallRegion = WallPolyline.ToRegion();
            }
            catch (Exception)
            {
                // The original exception is replaced by this message.
                throw new Exception("could not create wall region from BRAVOTRAWall polyline");
            }
        }
    }

    /// <summary>
    /// Class that manages Soffit and wall, of one soffit structure, and find corners of wall and soffit 
    /// </summary>
    public class SoffitStructure
    {
        public Polyline SoffitPolyline { get; set; }
        public Polyline WallPolyline { get; set; }
        public Polyline CompletePolyline { get; set; }
        public Region Region { get; set; }
        public Point3dCollection WallCorners { get; set; } = new Point3dCollection();
        public Point3dCollection SoffitCorners { get; set; } = new Point3dCollection();
        public bool Inscribed { get; set; }
        public Region InRoomRegion { get; internal set; }
        /// <summary>
        /// A vertex counts as a corner when a tiny line across it, running from 0.0001 before its
        /// parameter to 0.0001 after, lies fully inside Region. The first and last vertices are
        /// skipped; for 5 vertices, i runs from 1 to 3.
        /// </summary>
        public void FindWallCorners()
        {
            // first clear the list
            WallCorners.Clear();
            int numberOfVertices = WallPolyline.NumberOfVertices;
            // get the points in the list program
            for (int i = 1; i <= numberOfVertices - 2; i++)
            {
                Point3d pt1 = WallPolyline.GetPointAtParameter(i - 0.0001d);
                Point3d pt2 = WallPolyline.GetPointAtParameter(i + 0.0001d);
                if (new Line(pt1, pt2).IsLineCompletelyInside(Region))
                    WallCorners.Add(WallPolyline.GetPoint3dAt(i));
            }
        }
        public void FindSoffitCorners()
        {
            // first clear the list
            SoffitCorners.Clear();
            int numberOfVertices = SoffitPolyline.NumberOfVertices;
            // get the points in the list program
            for (int i = 1; i <= numberOfVertices - 2; i++)
            {
                Point3d pt1 = SoffitPolyline.GetPointAtParameter(i - 0.0001d);
                Point3d pt2 = SoffitPolyline.GetPointAtParameter(i + 0.0001d);
                if (new Line(pt1, pt2).IsLineCompletelyInside(Region))
                    SoffitCorners.Add(SoffitPolyline.GetPoint3dAt(i));
            }
        }
    }
}
