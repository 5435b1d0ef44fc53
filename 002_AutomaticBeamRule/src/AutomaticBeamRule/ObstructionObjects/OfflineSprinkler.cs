/*
 * Represents a sprinkler block reference whose deflector distance from the ceiling comes from its
 * extended data. It extends the uncovered region with shadow regions cast by obstruction objects,
 * and keeps those shadows both by object and by object ID.
 */
using AutomaticBeamRule.Models;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using NSVLibUtils.Welmebex;
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Collections.Generic;
using System.Linq;

using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace AutomaticBeamRule.ObstructionObjects;

internal class OfflineSprinkler : Sprinkler
{
    public override double DeflectorFromCeiling { get; set; }
    public BlockReference Blkref { get; }
    public Dictionary<ObstructionObject, Region> ObjectShadows { get; protected set; }
    public Dictionary<int, Region> ObjectIDShadows { get; protected set; }
    public OfflineSprinkler(BlockReference blkRef)
    {
        this.DeflectorFromCeiling = GetDeflectorFromXData(blkRef);
        this.Blkref = blkRef;
    }

    /// <summary>
    /// Reads deftoceiling under BeamRuleApp; any failure, including a missing key or unparsable
    /// text, yields 0.
    /// </summary>
    private double GetDeflectorFromXData(BlockReference blkRef)
    {
        Document doc = AcadApp.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;

        try
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
               return  double.Parse(XDataUtil.ReadXData(tr, blkRef.ObjectId, "BeamRuleApp", "deftoceiling"));
            }
        }
        catch
        {
            return 0 ; 
        }
    }

  

    private Dictionary<ObstructionObject, Region> CalculateObjectShadow()
    {
        return new Dictionary<ObstructionObject, Region>();
    }

    protected override void SetUncoveredRegion()
    {
        // The base runs first, then the shadows are united into the UncoveredRegion it leaves.
        base.SetUncoveredRegion();
        var map = CalculateObjectShadow();

        ObjectShadows = map;
        // ToDictionary would throw if two shadow keys shared an ID.
        ObjectIDShadows = map.ToDictionary(kvp => kvp.Key.ID, kvp => kvp.Value);

        if (map == null)
        {
            return;
        }
        else
        {
            foreach (var item in ObjectShadows.Keys)
            {
            // Each shadow region is merged into UncoveredRegion in place, so the region only
            // grows.
            UncoveredRegion.BooleanOperation(BooleanOperationType.BoolUnite ,ObjectShadows[item]);

            }
        }
    }
}
