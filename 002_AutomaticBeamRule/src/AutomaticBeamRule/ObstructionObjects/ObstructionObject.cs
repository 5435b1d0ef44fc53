/*
 * Models one obstruction entity in the drawing together with the zones used to judge it against a
 * sprinkler. Each constructor reads or receives the size and the height from the ceiling, then
 * picks a zone creator by object type. It builds the main zone and, when a sprinkler or deflector
 * height is given, a twenty-four-rule zone, and keeps the smaller of the two as the calculation
 * zone. AdjustObject rebuilds an object under new sprinkler data while keeping its ID, so the copy
 * still equals the original.
 */
using AutomaticBeamRule.ObstructionObjects;
using AutomaticBeamRule.ObstructionObjects.ZoneCreators;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;

using System;

using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using ObjectType = PelnoFen.Enums.BRAVOTRAObjects.ObjectType;

namespace AutomaticBeamRule.ObstructionObjects;




 

internal class ObstructionObject
{
    private IZoneCreator zoneCreator;
    private double deflectorHeight;
    public ObjectType Type { get; }
    public IObjectDimension Dimension { get; }
    public IZone MainZone { get; } 
    /// <summary>
    /// Left null when the object was built without a sprinkler; GetCalculationZone then falls back
    /// to MainZone.
    /// </summary>
    public IZone TwentyFourZone { get; }
    public IZone SecondLawZone { get; }
    public IZone CalculationZone { get; }

    public Point3d Position { get; }

    

   
    /// <summary>
    /// Distance from the ceiling as read from the entity's ToCeiling extended data; it is 0 when
    /// that data is absent or unreadable.
    /// </summary>
    public double ObjectHeightFromCeiling { get; protected set; }
    public Region? Region { get; internal set; }
    public Entity objEntity { get; }
    public bool IsCircle { get; }
    public int ID { get; }






    /// <summary>
    /// Builds the object on its own, opening a separate transaction for each extended-data read; an
    /// id of -1 asks IDAssigner for a fresh ID.
    /// </summary>
    public ObstructionObject(ObjectType type, Entity objEntity, IObjectSprinkler? sprinkler = null, int id = -1)
    {

        if (id == -1)
        {
            ID = IDAssigner.GetObstructionObjectID();
        }
        else
        {
            ID = id;
        }
        Dimension = new ObjectDimension(objEntity);
        Type = type;
        ObjectHeightFromCeiling =  GetHeightFromCeiling(objEntity);

        // The creator depends on Type, so Type must be set before this line.
        zoneCreator = ZoneCreatorRegistry.GetCreator(Type);

        MainZone = zoneCreator.GetMainZone(this.Dimension , objEntity);
        if (sprinkler!= null)
        {
        TwentyFourZone = zoneCreator.GetTwentyFourRuleZone(this.Dimension, objEntity, sprinkler.DeflectorFromCeiling!, ObjectHeightFromCeiling);
        }
        this.objEntity = objEntity;

        // Must run after MainZone and TwentyFourZone are set, since it compares their regions.
        CalculationZone = GetCalculationZone(this.MainZone, TwentyFourZone);

        var minPt = objEntity.GeometricExtents.MinPoint;
        var maxPt = objEntity.GeometricExtents.MaxPoint;
        var line = new LineSegment3d(minPt, maxPt);// the mid point of any 2 points of the bounding box
        // Example: extents (0,0,0) to (4,2,0) give Position (2,1,0).
        Position = line.MidPoint;
       line?.Dispose();

        if (objEntity is Circle)
        {
            IsCircle = true;
        }
        Region = objEntity.ToRegion();


    }
    /// <summary>
    /// Same steps as the constructor above, but every extended-data read goes through the caller's
    /// transaction tr.
    /// </summary>
    public ObstructionObject(Transaction tr ,ObjectType type, Entity objEntity, IObjectSprinkler? sprinkler = null, int id = -1)
    {

        if (id == -1)
        {
            ID = IDAssigner.GetObstructionObjectID();
        }
        else
        {
            ID = id;
        }
        Dimension = new ObjectDimension(tr ,objEntity);
        Type = type;
        ObjectHeightFromCeiling =  GetHeightFromCeiling(tr,objEntity);

        zoneCreator = ZoneCreatorRegistry.GetCreator(Type);

        MainZone = zoneCreator.GetMainZone(this.Dimension , objEntity);
        if (sprinkler!= null)
        {
        TwentyFourZone = zoneCreator.GetTwentyFourRuleZone(this.Dimension, objEntity, sprinkler.DeflectorFromCeiling!, ObjectHeightFromCeiling);
        }
        this.objEntity = objEntity;

        CalculationZone = GetCalculationZone(this.MainZone, TwentyFourZone);

        var minPt = objEntity.GeometricExtents.MinPoint;
        var maxPt = objEntity.GeometricExtents.MaxPoint;
        var line = new LineSegment3d(minPt, maxPt);// the mid point of any 2 points of the bounding box
        Position = line.MidPoint;
       line?.Dispose();

        if (objEntity is Circle)
        {
            IsCircle = true;
        }
        Region = objEntity.ToRegion();


    }

    /// <summary>
    /// Reads ToCeiling through tr. A missing key or unparsable text gives 0, and CENT units
    /// multiply by 25.4, so 10 becomes 254.
    /// </summary>
    private double GetHeightFromCeiling(Transaction tr , Entity objEntity)
    {
        double  useless = 0 ;
        try
        {
            useless = double.Parse(XDataUtil.ReadXData(tr ,objEntity.ObjectId, NSVRegAppNames.NSV_XDATA_3.ToString(), "ToCeiling").ToString());
        }
        catch { return 0;}
        if (InputData.Unit != Unit.CENT)
        return  useless ;
        else
            return useless * 25.4 ;  
    }
    /// <summary>
    /// Used by AdjustObject. It reuses the given size and ceiling height instead of reading
    /// extended data, and always builds the twenty-four-rule zone from deflectorHeight.
    /// </summary>
    private ObstructionObject( ObjectType type, Entity objEntity, Point3d position, double deflectorHeight, IObjectDimension dim , double heightFromCeiling , int id = -1)
    {
        if (id == -1)
        {
            ID = IDAssigner.GetObstructionObjectID();
        }
        else
        {
            ID = id;
        }
        Dimension = dim;
        Type = type;
        ObjectHeightFromCeiling = heightFromCeiling;

        zoneCreator = ZoneCreatorRegistry.GetCreator(Type);

        MainZone = zoneCreator.GetMainZone(this.Dimension , objEntity);
        TwentyFourZone = zoneCreator.GetTwentyFourRuleZone(this.Dimension, objEntity, deflectorHeight, ObjectHeightFromCeiling);
        this.objEntity = objEntity;

        CalculationZone = GetCalculationZone(this.MainZone, TwentyFourZone);

        var minPt = objEntity.GeometricExtents.MinPoint;
        var maxPt = objEntity.GeometricExtents.MaxPoint;
        var line = new LineSegment3d(minPt, maxPt);// the mid point of any 2 points of the bounding box
        Position = line.MidPoint;
        line?.Dispose();

        if (objEntity is Circle)
        {
            IsCircle = true;
        }
        Region = objEntity.ToRegion();


    }

    /// <summary>
    /// Same as the overload above, but runs in its own transaction, which the finally commits even
    /// when parsing fails.
    /// </summary>
    private double GetHeightFromCeiling(Entity objEntity)
    {
        Document doc = AcadApp.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;

        double  useless = 0 ;

        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            try
            {
            useless = double.Parse(XDataUtil.ReadXData(tr ,objEntity.ObjectId, NSVRegAppNames.NSV_XDATA_3.ToString(), "ToCeiling").ToString());
            }
            catch {return 0;}
            finally{
            tr.Commit();
            }
        }
        if (InputData.Unit != Unit.CENT)
            return  useless ;
        else
            return useless * 25.4 ;
            
    }

    /// <summary>
    /// Picks the smaller zone. With a main area of 100, a twenty-four-rule area of 60 wins, while
    /// 120 falls back to the main zone. Equal areas choose the twenty-four-rule zone because the
    /// test is strict.
    /// </summary>
    private IZone GetCalculationZone(IZone mainZone, IZone twentyFourZone)
    {
        if ((twentyFourZone == null) ||
            twentyFourZone.IsNullZone )
        {
            return mainZone;
        }
        else
        {
            if (twentyFourZone.ZoneRegion.Area > mainZone.ZoneRegion.Area)
            {
                return mainZone;

            }
            else
                return twentyFourZone;

        }
    }

    /// <summary>
    /// Rebuilds from the entity with the sprinkler's deflector, rereading extended data; passing ID
    /// keeps the new object equal to this one.
    /// </summary>
    internal ObstructionObject AdjustObject(IObjectSprinkler sprinkler)
    {
        return new ObstructionObject( this.Type, this.objEntity, sprinkler, ID);
    }
    /// <summary>
    /// Lighter rebuild: keeps Dimension and ObjectHeightFromCeiling and only redoes the zones for
    /// the new deflector height.
    /// </summary>
    internal ObstructionObject AdjustObject(Point3d position,double deflectorHeight)
    {
        return new ObstructionObject( this.Type, this.objEntity ,position , deflectorHeight ,  this.Dimension  ,  this.ObjectHeightFromCeiling  , ID);
    }
    /// <summary>
    /// Two objects are equal only when both the ID and the entity's ObjectId match.
    /// </summary>
    public override bool Equals(object obj)
    {
        var @object = obj as ObstructionObject;
        return @object != null &&
               this.ID == @object.ID  &&
               @object.objEntity.ObjectId == this.objEntity.ObjectId;
    }

    /// <summary>
    /// Hashes only the ID, which equal objects always share, so the hash stays consistent with
    /// Equals.
    /// </summary>
    public override int GetHashCode()
    {
        return 1213502048 + this.ID.GetHashCode();
    }
}
