/*
 * Holds a room's wall outline both as a Polyline and as a Region built from it. The first
 * constructor wraps an existing polyline. The second asks WallDefiner to have the user define the
 * wall, and it may raise FormLoader's show-form flag.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Design_Assistant;
using GardaVik.WallSoffit;
using System;
using System.Linq;

namespace Design_Assistant
{
    public class RoomWalls
    {
        public Polyline Polyline { get; private set; }
        public Region Region { get; private set; }

        public RoomWalls(Polyline wallPolyline)
        {
            Polyline = wallPolyline;

            // Any failure from ToRegion is replaced by an exception with a fixed message, and the
            // original exception is lost.
            try
            {
                this.Region = this.Polyline.ToRegion();
            }
            catch (Exception)
            {
                throw new Exception("could not create wall region from NSVWall polyline");
            }
        }

        public RoomWalls(bool considerSoffits, Point3d? fixFirstPoint = null, bool drawUnAligned = false)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            WallDefiner wallDefiner = new WallDefiner(InputData.Unit, true);
            Polyline wallPolyline;
            
            if (drawUnAligned == false)
            {
                wallPolyline = wallDefiner.DefineAlignedWall(true);
            }
            else
            {
                wallPolyline = wallDefiner.DefineUnAlignedWall(true);
            }

            // The flag is only ever set to true here, never reset.
            if (wallDefiner.ShowForm)
            {
                FormLoader.ShowForm = true;
            }

            // A null polyline from the definer is treated as the user cancelling.
            if (wallPolyline == null)
            {
                throw new OperationCanceledException();
            }

            // Unlike the other constructor, a failure here propagates as it is.
            Region = wallPolyline.ToRegion();
            Polyline = wallPolyline;
        }            
    }    
}
