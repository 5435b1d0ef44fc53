/*
 * Works out the second-law offset for an obstruction seen by one sprinkler. GetOffset gathers the
 * sprinkler blocks in the drawing and reads each one's spacing from its XData. It keeps those near
 * the obstruction other than the given sprinkler, and asks FindMostImportantSprinkler for the one
 * whose coverage leaves the smallest shadow. That sprinkler's spacing times 12 is the offset, or
 * -1 when none qualifies.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using static AutomaticBeamRule.NSVEntityFinder;
using System;
using System.Collections.Generic;
using System.Linq;

namespace AutomaticBeamRule.ObstructionObjects.ZoneCreators
{
    internal class SecondLawOfssetCreator
    {
        private IObjectSprinkler sprinkler;
        private int ID;
        ObstructionStandard _standard;
        public SecondLawOfssetCreator(IObjectSprinkler sprinkler, int obstructionID)
        {
            this.sprinkler = sprinkler;
            ID = obstructionID;
            _standard = ObstructionStandard.GetInstance();
        }

        internal double GetOffset(Entity objectEntity)
        {
            Point3d entityMidPoint = objectEntity.GetEntityCenter();
            var sprinklers = SprinklerFinder.FindAll();
            Dictionary<BlockReference, double> spacingDictionary = new Dictionary<BlockReference, double>();
            foreach (var item in sprinklers)
            {
                double unit = ReadSpacing(item);
                // Add throws if the finder returns the same block reference twice.
                spacingDictionary.Add(item, unit);
            }
            // Keeps sprinklers closer to the obstruction centre than 48 times their own spacing (a
            // spacing of 10 allows 480). Drops any within 0.01 of the given sprinkler, so it is
            // not compared with itself.
            var filteredSprinklers = sprinklers.Where(item => 
            item.Position.DistanceTo(entityMidPoint) < spacingDictionary[item] * 12 * 4 && // distance check
                item.Position.DistanceTo(this.sprinkler.Position) > 0.01);

            OfflineSprinkler mostImportantSprinkler = FindMostImportantSprinkler(objectEntity, sprinkler, filteredSprinklers);
            if (mostImportantSprinkler == null)
                return -1;
            // A spacing of 10 gives an offset of 120.
            return ReadSpacing(mostImportantSprinkler.Blkref) * 12;
        }

        private OfflineSprinkler FindMostImportantSprinkler(Entity objectEntity, IObjectSprinkler sprinkler, IEnumerable<BlockReference> sprinklers)
        {
            OfflineSprinkler min = null;
            double minArea = double.MaxValue;

            foreach (var item in sprinklers)
            {
                var offlineSprinkler = new OfflineSprinkler(item);
                offlineSprinkler.Position = item.Position;
                // The subtraction is done on a clone, which is disposed at the end of each pass.
                Region shadow = sprinkler.CalculateShadow(objectEntity).Clone() as Region;
                shadow.BooleanOperation(BooleanOperationType.BoolSubtract, offlineSprinkler.CoveredRegion);
                if (shadow.Area < minArea)
                {
                    min = offlineSprinkler;
                    minArea = shadow.Area;
                }
                shadow.Dispose();
            }
            // With no candidates, minArea stays at double.MaxValue and null is returned. Otherwise
            // the best candidate counts only if its leftover shadow is below ApprovableShadow
            // (20).
            if (minArea < _standard.ApprovableShadow)
            {
                return min;
            }

            return null;
        }

        private double ReadSpacing(BlockReference sprinklerBlk)
        {
            Database _dataBase = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            try
            {
                using (Transaction tr = _dataBase.TransactionManager.StartTransaction())
                {
                    string value = XDataUtil.ReadXData(tr, sprinklerBlk.ObjectId, "BeamRuleApp", "spacing");
                    // این تابع اگر چندتا مقدار را بازگرداند  اولین مقدار را از جدول دریافتی میدهد
                    if (!value.Contains('x'))
                    {
                        tr.Commit();
                        return double.Parse(value);
                    }
                    // For "10 x 12" the index is 3, and Substring(0, 2) yields "10", dropping the
                    // character just before the x as well.
                    int index = value.IndexOf('x');
                    tr.Commit();
                    return double.Parse(value.Substring(0, index - 1));
                }
            }
            catch
            {
                // Any failure, such as missing XData or an unparsable number, yields 0. No
                // distance is below 0, so the filter in GetOffset then excludes that sprinkler.
                return 0;
            }
        }
    }
}
