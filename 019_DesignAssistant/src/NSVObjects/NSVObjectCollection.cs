/*
 * Builds and caches one in-memory list of zone objects, read from hidden circles and polylines in
 * the active drawing. GetInstance creates the shared instance on first use, and its constructor
 * calls Populate. Populate gathers candidates through GetAllEntities and reads each one's type
 * from extended data. It wraps each zone-type entity whose centre lies inside the wall region in
 * an NSVObject, skipping any whose restricted region matches one already held (Contains and
 * AreTheSame). KillInstance drops the shared instance, so the next GetInstance rebuilds the list
 * from the drawing.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using GardaVik.Objects;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Zone = GardaVik.Objects.Zone;
using ObjectType = PelnoFen.Enums.BRAVOTRAObjects.ObjectType;
using PelnoFen.Enums;
using Autodesk.AutoCAD.DatabaseServices;
using Gile.AutoCAD.R20.Geometry;

namespace Design_Assistant.NSVObjects
    {
  internal class NSVObjectCollection
    {
    /// <summary>
    /// Shared instance: null until GetInstance first runs, and null again after KillInstance.
    /// </summary>
    protected static NSVObjectCollection _instacne = null;
    /// <summary>
    /// Returns an array copy, so callers can enumerate it but cannot change the held list.
    /// </summary>
    public IEnumerable<INSVObject>             TotalNSVObjects => NSVObjectsInternal.ToArray();
    protected        List<INSVObject>          NSVObjectsInternal  { get; set; }

    /// <summary>
    /// Creates the object list and populates it from the drawing.
    /// </summary>
    private NSVObjectCollection()
      {
      NSVObjectsInternal = new List<INSVObject>();
      Populate();
      }

    /// <summary>
    /// Rebuilds the list from scratch on each call. If Structures.Wall is null or cloning the
    /// soffit outlines throws, it returns with the list left empty.
    /// </summary>
    public void Populate()
      {
      var doc   = Application.DocumentManager.MdiActiveDocument.Database;
      var totalEntities=GetAllEntities();
      NSVObjectsInternal   = new List<INSVObject>();
      if(Structures.Wall == null) return;
      var soffitPolylines = new List<Polyline>();
      try
      {
      // The soffit outlines are cloned once here, and this same list is handed to every zone built
      // below.
      soffitPolylines = Structures.SoffitStructutes.Select(item=>item.CompletePolyline.Clone() as Polyline).ToList();
      }
      catch (Exception)
      {
      return;
      }
      using (var tran = doc.TransactionManager.StartTransaction())
        {
        foreach (var totalEntity in totalEntities)
          {
          var entity = tran.GetObject(totalEntity.ObjectId, OpenMode.ForRead) as Entity;
          // The type key is read from the NSV_XDATA_3 application data; a missing or unknown value
          // makes TryParse fail.
          var objectType = Enum.TryParse(XDataUtil.ReadXData(tran,entity.ObjectId,NSVRegAppNames.NSV_XDATA_3.ToString(),"type"),out ObjectType objectType1);
          if (!objectType)
            {
            // Commits and throws on the first entity with a bad type, so Populate stops and the
            // list keeps only the objects added before it.
            tran.Commit();
            throw new Exception("Object Type not set right!");
            }
          // Sprinkler, obstacle, clear, any-object and drycoterminus entries are ignored; every
          // other type becomes a zone.
          switch (objectType1)
            {
            case ObjectType.Sprinkler: break;
            case ObjectType.Obstacle: break;
            case ObjectType.ClearArea or ObjectType.AnyObject: break;
            case ObjectType.DrycoterminusArea: break;
            default:
            Point3d center;
            Zone zone;
            // Anything that is not a polyline is cast as a circle, since GetAllEntities only
            // selects circles and lightweight polylines. A centre outside the wall region drops
            // the entity.
            if (entity is Polyline polyline)
              {
              center = polyline.Centroid();
              if (!Check.IsPointInside(Structures.Wall.Region, center)) break;
              zone = new(InputData.Unit, objectType1, polyline.Clone() as Polyline, InputData.StandardEdition, InputData.StandardName,Structures.Wall.Polyline.Clone() as Polyline,soffitPolylines);
              }
            else
              {
              center = (entity as Circle).Center;
              if (!Check.IsPointInside(Structures.Wall.Region, center)) break;
              zone = new(InputData.Unit, objectType1, entity as Circle, InputData.StandardEdition, InputData.StandardName,Structures.Wall.Polyline.Clone() as Polyline,soffitPolylines);
              }
            INSVObject nsvObject = new NSVObject(center, zone, objectType1, InputData.StandardEdition, InputData.StandardName,null,null);
            _                    = nsvObject.Message;
            // Inside the switch, continue moves on to the next entity, so a zone whose restricted
            // region equals one already in the list is not added twice.
            if (Contains(nsvObject)) continue;
            NSVObjectsInternal.Add(nsvObject);
            break;
            }
          }
        tran.Commit();
        }
      }
    /// <summary>
    /// Collects circles and lightweight polylines on the objects layer that carry NSV_XDATA_3 data,
    /// keeping only the hidden ones. Returns an empty list if the selection does not succeed.
    /// </summary>
    private static IEnumerable<Entity> GetAllEntities()
      {
      var enties = new List<Entity>();
      var       ed       = Application.DocumentManager.MdiActiveDocument.Editor;
      var       doc      = Application.DocumentManager.MdiActiveDocument.Database;
      var       filter = new SelectionFilter(new TypedValue[]
                                           { new(0, "CIRCLE,LWPOLYLINE"), new(8, NSVLayers.Objects), new(1001, NSVRegAppNames.NSV_XDATA_3) });
      var result = ed.SelectAll(filter);
      if (result.Status != PromptStatus.OK) return enties;
      using (var tran = doc.TransactionManager.StartTransaction())
        {
        foreach (var oID in result.Value.GetObjectIds())
                            if ((tran.GetObject(oID, OpenMode.ForWrite) as Entity).Visible==false)   enties.Add(tran.GetObject(oID, OpenMode.ForWrite) as Entity);
        }
      return enties;
      }

    public static NSVObjectCollection GetInstance()
      {
      //check the global instance
      _instacne ??= new NSVObjectCollection();
      return _instacne;
      }

    /// <summary>
    /// Compares restricted regions rather than references, returning true on the first held object
    /// whose region AreTheSame judges equal.
    /// </summary>
    public bool Contains(INSVObject nsvObject)
      {
      foreach (var eEntity in NSVObjectsInternal)
        {
        var reg1 = eEntity.Zone.RestrictedRegion;
        var reg2 = nsvObject.Zone.RestrictedRegion;
        var areTheSame = AreTheSame(reg1,reg2);
        if (areTheSame == true) return areTheSame;
        }
      return false;
      }

    /// <summary>
    /// Clears only the shared reference; the next GetInstance builds and populates a new
    /// collection.
    /// </summary>
    public void KillInstance()
      {
      _instacne = null;
      }

    /// <summary>
    /// Two regions count as equal when both differences are empty: reg1 minus reg2 and reg2 minus
    /// reg1 must each have exactly zero area. For two identical 10 by 10 squares, both differences
    /// have area 0 and the result is true. Shift one square by 1 and each difference has area 10,
    /// so the result is false. Clones are used because BooleanOperation changes the region it is
    /// called on.
    /// </summary>
    public static bool AreTheSame(Region reg1, Region reg2)
      {
      var reg1Clone = reg1.Clone() as Region;
      var reg2Clone = reg2.Clone() as Region;
      reg1Clone.BooleanOperation(BooleanOperationType.BoolSubtract, reg2Clone);
      var unionReg1Reg2 =reg1Clone.Clone() as Region;
      reg1Clone = reg1.Clone() as Region;
      reg2Clone = reg2.Clone() as Region;
      reg2Clone.BooleanOperation(BooleanOperationType.BoolSubtract, reg1Clone);
      var unionReg2Reg1 = reg2Clone.Clone() as Region ;
      var area1 =unionReg1Reg2.Area;
      var area2 =unionReg2Reg1.Area;
      reg1Clone.Dispose();
      reg2Clone.Dispose();
      unionReg1Reg2.Dispose();
      unionReg2Reg1.Dispose();
      return area1 == 0 && area2 == 0;
      }

    }
  }
