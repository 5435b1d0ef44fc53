/*
 * Collects, for one sprinkler, the other sprinklers whose insertion points lie within twice its
 * spacing. PendentSprinkler.SetNeighburs stores the result, and RegionToCover later draws one
 * bisector toward each of these neighbours.
 */
using Autodesk.AutoCAD.DatabaseServices;
using SprinklerCoverage.Sprinkler;
using System;
using System.Collections.Generic;

namespace SprinklerCoverage.FindACA
{
    public class NeighbourFinder
    {

        /// <summary>
        /// Compares sprinklers by ObjectId, so the current sprinkler is skipped even if it is in
        /// the list. A neighbour counts only when strictly closer than 2 × Spacing: with Spacing
        /// 4600, one at 9199 is kept and one at 9200 is not.
        /// </summary>
        public static List<PendentSprinkler> GetFromList(PendentSprinkler currentSprinkler, List<PendentSprinkler> totalSprinklers)
        {
            List<PendentSprinkler> localList = new List<PendentSprinkler>();

            try
            {
                var distance = currentSprinkler.Spacing;
                using (var tr = currentSprinkler.BlockRef.Database.TransactionManager.StartTransaction())
                {                  
                    foreach (PendentSprinkler sprinkler in totalSprinklers)
                    {
                        if (currentSprinkler.BlockRef.ObjectId != sprinkler.BlockRef.ObjectId)
                        {
                            if (currentSprinkler.BlockRef.Position.DistanceTo(sprinkler.BlockRef.Position) < (distance * 2))
                            {
                                localList.Add(sprinkler);
                            }
                        }
                    }
                    tr.Commit();
                }              
                return localList;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            
        }
    }
}
