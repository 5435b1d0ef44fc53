/*
 * Builds one region that unites the covered areas of sprinklers placed at the given points. For
 * each point it prepares wallsAndSoffit, creates a sprinkler of the configured orientation, moves
 * it to the point and unites its CoveredArea into the result. An empty point collection returns an
 * empty Region.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Runtime;
using Design_Assistant.Sprinkler;
using Design_Assistant.CheckDALBENIAStuff;

namespace Design_Assistant.CheckNSLStuff
{
    public class CombinedArea
    {
        /// <summary>
        /// A rotationAngle of -1 leaves PCA.Rotation untouched and passes false as the
        /// constructor's last argument. Any other value passes true and is written to PCA.Rotation.
        /// </summary>
        public static Region GetRegion(Point3dCollection sprinklerPlacements, WallsAndSoffits wallsAndSoffit, double rotationAngle)
        {
            Region combinedArea = new();
            foreach (Point3d sprinklerPoint in sprinklerPlacements)
            {
                AbstractSprinkler sprinkler;
                if (InputData.SprinklerOrientation == SprinklerOrientation.Pendent)
                {
                    // This must run before the constructor below. The sidewall branch passes the
                    // point, and its constructor then reads SprinklerRotation and BaseLine.Item1
                    // from wallsAndSoffit.
                    wallsAndSoffit.SetSprinkler();
                    sprinkler = new PendentSprinkler(wallsAndSoffit.RoomWalls.Polyline,
                        wallsAndSoffit.SoffitStructures, CeilingPocketSetting.ShouldForce, rotationAngle != -1);
                    if (rotationAngle != -1)
                        sprinkler.PCA.Rotation = rotationAngle;
                }
                else
                {
                    wallsAndSoffit.SetSprinkler(sprinklerPoint);
                    sprinkler = new SidewallSprinkler(wallsAndSoffit.SprinklerRotation,
                        wallsAndSoffit.RoomWalls.Polyline, wallsAndSoffit.SoffitStructures,
                        wallsAndSoffit.BaseLine.Item1);
                }
                sprinkler.Position = sprinklerPoint;

                // A sprinkler whose CoveredArea is null adds nothing to the union.
                if (sprinkler.CoveredArea != null)
                {
                    combinedArea.BooleanOperation(BooleanOperationType.BoolUnite, sprinkler.CoveredArea);
                }

            }
            return combinedArea;
        }
    }
}
