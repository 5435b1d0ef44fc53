/*
 * Builds one sprinkler object per input point and collects the regions they cover.
 * ConstructSprinklers picks pendent or sidewall sprinklers from the global InputData orientation,
 * sets each one's position, and hands back the list. Find then keeps a clone of every non-null
 * CoveredArea. A single WallsAndSoffits instance is shared and updated for each point.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Design_Assistant.CheckNSLStuff;
using Design_Assistant.Sprinkler;
using PelnoFen.Enums;
using Design_Assistant.CheckDALBENIAStuff;

namespace Design_Assistant
{
    internal class CoverageFinder
    {
        internal static List<Region> Find(Point3dCollection sprinklerPoints, WallsAndSoffits wallsAndSoffit, Region combinedArea, double rotationAngle)
        {
            List<Region> coverageList = new();

            foreach (AbstractSprinkler sprinkler in ConstructSprinklers(sprinklerPoints, wallsAndSoffit, combinedArea, rotationAngle))
            {
                // Sprinklers with a null CoveredArea are skipped, so the result can be shorter
                // than the point collection.
                if (sprinkler.CoveredArea != null)
                {
                    coverageList.Add(sprinkler.CoveredArea.Clone() as Region);
                }
            }

            return coverageList;
        }

        public static List<AbstractSprinkler> ConstructSprinklers(Point3dCollection sprinklerPoints, WallsAndSoffits wallsAndSoffit, Region combinedArea, double rotationAngle)
        {
            List<AbstractSprinkler> sprinklerList = new List<AbstractSprinkler>();
            UnorderedPendentSprinkler? testPendentSprinkler;
            UnorderedSidewallSprinkler? testSidewallSprinkler;

            foreach (Point3d point in sprinklerPoints)
            {
                // The orientation is a global setting, so every point in one call takes the same
                // branch.
                if (InputData.SprinklerOrientation == SprinklerOrientation.Pendent)
                {
                    // A rotationAngle of -1 means no fixed rotation: the flag is false and
                    // PCA.Rotation keeps its default. Any other value, for example 90, passes true
                    // and is assigned to PCA.Rotation.
                    testPendentSprinkler = new UnorderedPendentSprinkler(wallsAndSoffit.RoomWalls.Polyline, wallsAndSoffit.SoffitStructures, CeilingPocketSetting.ShouldForce, rotationAngle == -1 ? false : true, combinedArea);
                    if (rotationAngle != -1)
                        testPendentSprinkler.PCA.Rotation = rotationAngle;

                    // Position is set only after construction and rotation.
                    testPendentSprinkler.Position = point;

                    sprinklerList.Add(testPendentSprinkler);
                }
                else
                {
                    // SetSprinkler has to run first, because the rotation, BaseLine and
                    // UseModifiedBasePCA values read below come from this shared object and change
                    // for each point.
                    wallsAndSoffit.SetSprinkler(point);

                    testSidewallSprinkler = new UnorderedSidewallSprinkler(wallsAndSoffit.SprinklerRotation, wallsAndSoffit.RoomWalls.Polyline, wallsAndSoffit.SoffitStructures, wallsAndSoffit.BaseLine.Item1, combinedArea);
                    if (wallsAndSoffit.UseModifiedBasePCA)
                        testSidewallSprinkler.UseModifiedBaseSoffit = true;

                    testSidewallSprinkler.Position = point;

                    sprinklerList.Add(testSidewallSprinkler);
                }
            }

            return sprinklerList;
        }
    }
}
