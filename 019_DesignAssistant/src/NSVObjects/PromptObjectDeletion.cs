/*
 * Lets the user erase hidden zone boundaries from the drawing by picking them. Prompt collects the
 * invisible circles and polylines on the Objects layer and shows them. It labels each with its
 * type text at its centroid or centre, then asks PromptEntitiesToRemove for the set to erase. The
 * set and the labels are erased in one transaction, and only the entities that were not erased are
 * hidden again. PromptEntitiesToRemove runs its pick loop inside its own transaction and removes
 * every highlight before it returns.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using Gile.AutoCAD.R20.Geometry;
using PelnoFen.Enums;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Design_Assistant.NSVObjects
  {
  static class PromptObjectDeletion
    {
    public static void Prompt()
      {
      var ed = Application.DocumentManager.MdiActiveDocument.Editor;
      var doc = Application.DocumentManager.MdiActiveDocument.Database;

      var invisbleEntities = GetInvisibleEntities();
      var texts=new List<DBText>();
      // Shows the hidden entities first so the user can see and pick them.
      LocalUtils.ToggleEntitesVisibilityState(invisbleEntities,true);
      using (var trans = doc.TransactionManager.StartTransaction())
        {
        foreach (var invisbleEntity in invisbleEntities)
          {
          // The label text is the raw type value from the NSV_XDATA_3 data.
          var type = XDataUtil.ReadXData(trans,invisbleEntity.ObjectId,NSVRegAppNames.NSV_XDATA_3.ToString(), "type");
          DBText text = new();
          text.TextString = type;
          if (invisbleEntity is Polyline polyline) text.Position = polyline.Centroid();
          else if (invisbleEntity is Circle circle)text.Position = circle.Center;
          // Fixed height of 10 drawing units, whatever the drawing scale.
          text.Height = 10;
          texts.Add(text);
          }
        trans.Commit();
        }

      // The labels are erased below through their ObjectId, so they must be in the database by the
      // time the prompt ends.
      doc.DrawObjects(texts.ToArray());
      var invisbleEntitiesToRemove = PromptEntitiesToRemove();
      using (var trans = doc.TransactionManager.StartTransaction())
        {
        foreach (var invisbleEntityToRemove in invisbleEntitiesToRemove)
          {
          // Erased entities are taken out of the list so the final visibility toggle does not
          // touch them. A picked entity that was not hidden has no match here but is still erased.
          var possible =invisbleEntities.FirstOrDefault(item=>item.ObjectId==invisbleEntityToRemove.ObjectId)  ;
          if (possible != null)invisbleEntities.Remove(possible);
            (trans.GetObject(invisbleEntityToRemove.ObjectId, OpenMode.ForWrite) as Entity).Erase();

          }
        //delete texts
        foreach (var text in texts)
          {
          (trans.GetObject(text.ObjectId, OpenMode.ForWrite) as DBText).Erase();
          }
        trans.Commit();
        }
      // Hides the remaining entities again, restoring their state from before the prompt.
      LocalUtils.ToggleEntitesVisibilityState(invisbleEntities,false);

      }

    /// <summary>
    /// Collects the invisible polylines and circles on the layout layer.
    /// </summary>
    /// <returns></returns>
    private static List<Entity> GetInvisibleEntities()
      {
      var ed = Application.DocumentManager.MdiActiveDocument.Editor;
      var doc = Application.DocumentManager.MdiActiveDocument.Database;
      // Filters on the layer named Objects. Unlike the selection in NSVObjectCollection, it does
      // not require the extended data.
      var result = ed.SelectAll(new SelectionFilter(new[] {new TypedValue(0, "LWPOLYLINE,CIRCLE"),new TypedValue(8,"Objects")})) ;
      if (result.Status != PromptStatus.OK)return  new List<Entity>();

      var entities =new List<Entity>();
      using (var tran =doc.TransactionManager.StartTransaction())
        {
        foreach (var oID in result.Value.GetObjectIds())
          {
          var item = tran.GetObject(oID, OpenMode.ForWrite) as Entity;
          // Only hidden entities are kept; visible ones on the layer are ignored.
          if (!item.Visible) entities.Add(item);
          }
        tran.Commit();
        }
      return entities;
      }

    /// <summary>
    /// Builds the erase set by picking: picking a chosen entity again unselects it, Esc clears the
    /// set, and the keyword adds matching boundaries.
    /// </summary>
    private static List<Entity> PromptEntitiesToRemove()
      {
      // The loop below ends on Enter, on Esc (with the set cleared), on any other non-pick status,
      // or once Select similar has run.
      var resultEntities = new List<Entity>();
      var ed=Application.DocumentManager.MdiActiveDocument.Editor;
      var doc=Application.DocumentManager.MdiActiveDocument.Database;
      var promptSelectionOptions = new PromptSelectionOptions();
      promptSelectionOptions.MessageForAdding = "Selecte objects you want to delete: ";
      var selectionFilter = new SelectionFilter(new[]
                                                { new TypedValue(0, "LWPOLYLINE,CIRCLE"), new TypedValue(8,"Objects") });
      var entityOptions=new PromptEntityOptions("\nSelect a defined object's boundary"){};
      entityOptions.SetRejectMessage("\nSelect object not valid!");
      entityOptions.AddAllowedClass(typeof(Polyline),true);
      entityOptions.AddAllowedClass(typeof(Circle),true);
      entityOptions.AllowNone = true;
      entityOptions.Keywords.Add("Select similar");

      using (var tran = doc.TransactionManager.StartTransaction())
        {
        try
          {
          while (true)
          {
            // The keyword is hidden and disabled while the set is empty, because Select similar
            // uses the last added entity as its reference.
            if (resultEntities.Count == 0)
              {
              entityOptions.Keywords[0].Visible=false;
              entityOptions.Keywords[0].Enabled =false;
              }
            else
              {
              entityOptions.Keywords[0].Visible=true;
              entityOptions.Keywords[0].Enabled =true;
            }
            var per = ed.GetEntity(entityOptions);
            if (per.Status == PromptStatus.Keyword )
              {
                 // Only the reply Select runs the similar search; any other keyword reply
                 // re-prompts through the continue below.
                 if (per.StringResult== "Select")  
              {
              var currentEntity = tran.GetObject(resultEntities[resultEntities.Count - 1].ObjectId, OpenMode.ForWrite) as Curve;
              var currentEntityReadXdata= XDataUtil.ReadXData(tran,currentEntity.ObjectId,NSVRegAppNames.NSV_XDATA_3.ToString(),"type");
              var predicate =ed.SelectAll(selectionFilter);
              // If the selection fails, the set is cleared and an exception is thrown. The finally
              // block still commits, and Prompt never reaches its erase step.
              if (predicate.Status!=PromptStatus.OK)
                {
                resultEntities.Clear();
                throw new Exception("\n error selecting similar objects");
                }
                foreach (var oID in predicate.Value.GetObjectIds())
                  {
                  var possible = tran.GetObject(oID, OpenMode.ForRead) as Curve;
                  var possibleReadXdata= XDataUtil.ReadXData(tran,oID,NSVRegAppNames.NSV_XDATA_3.ToString(),"type");
                  // A match needs exactly the same area and type value as the reference and must
                  // not already be in the set. For a type A reference circle of area 314.16,
                  // another type A circle of area 314.16 is added. A type B circle of that area is
                  // not, and neither is a type A one of area 314.15.
                  if (possible.Area == currentEntity.Area  && possibleReadXdata == currentEntityReadXdata && !resultEntities.Any(item=>item.ObjectId==possible.ObjectId) )
                    {
                    possible.Highlight();
                    resultEntities.Add(possible);
                    }
                  }
                 // After the similar search the loop ends at once, so no further picks follow.
                 break;
              }
                 continue;
              }
            if (per.Status == PromptStatus.OK)
              {
              // Picking an entity already in the set takes it out again and removes its highlight.
              if (resultEntities.Any(item => item.ObjectId == per.ObjectId))
                {
                var index = resultEntities.First(item => item.ObjectId == per.ObjectId);
                index.Unhighlight();
                resultEntities.Remove(index);
                }
              else
                {
                var result = tran.GetObject(per.ObjectId, OpenMode.ForWrite)as Entity;
                result.Highlight();
                resultEntities.Add(result);
                }
              }

            // Esc clears the whole set, so nothing is erased; Enter ends with the set as picked.
            if (per.Status == PromptStatus.Cancel) resultEntities.Clear();

            // Enter returns None because AllowNone is set. That status, and any other that is
            // neither OK nor Keyword, ends the loop with the current set.
            if (per.Status != PromptStatus.OK && per.Status != PromptStatus.Keyword) break;
            }
          }
        finally
          {
          // Highlights are removed whether the loop ends normally or by exception.
          foreach (var enity in resultEntities) enity.Unhighlight();
          tran.Commit();
          }
        }
      return resultEntities;
      }
    }
  }
