/*
 * Snaps a sprinkler point onto the nearest reflection found on either the room walls or any soffit
 * outline. AdjustPoint computes both candidates and returns the closer one; when the two distances
 * are equal it returns the soffit reflection.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Design_Assistant.Sprinkler;

namespace Design_Assistant.CheckNSLStuff
{
    class SprinklerPositionAdjuster
    {

        private WallsAndSoffits _wallsAndSoffit;
        public SprinklerPositionAdjuster(WallsAndSoffits wallsAndSoffit)
        {
            _wallsAndSoffit = wallsAndSoffit;
        }

        public Point3d AdjustPoint(Point3d sprinklerPoint)
        {
            Point3d reflectionOnSoffit = FindReflectionOnSoffits(sprinklerPoint);
            Point3d reflectionOnWalls = FindReflectionOnWalls(sprinklerPoint);

            if (!(reflectionOnSoffit.DistanceTo(sprinklerPoint) > reflectionOnWalls.DistanceTo(sprinklerPoint)))
                return reflectionOnSoffit;
            return reflectionOnWalls;
        }

        private Point3d FindReflectionOnWalls(Point3d sprinklerPoint)
        {
            Point3d reflection = LocalUtils.FindReflectionOnPolyline(sprinklerPoint, _wallsAndSoffit.RoomWalls.Polyline, 100000);
            return reflection;

        }
        private Point3d FindReflectionOnSoffits(Point3d sprinklerPoint)
        {
            // The starting value is a far point offset by 1,000,000 on each axis, so any real
            // soffit reflection replaces it. With no soffits, this sentinel remains, and the wall
            // reflection normally wins the comparison in AdjustPoint.
            Point3d reflection =  sprinklerPoint.Add(new Vector3d(1000000,1000000,1000000));
            foreach (SoffitStructure soffitStructure in _wallsAndSoffit.SoffitStructures)
            {
                Point3d localReflection = LocalUtils.FindReflectionOnPolyline(sprinklerPoint, soffitStructure.SoffitPolyline, 100000);
                if (localReflection.DistanceTo(sprinklerPoint) < reflection.DistanceTo(sprinklerPoint))
                {
                    reflection = localReflection;
                }
            }
            
            return reflection;
        }
    }
}
