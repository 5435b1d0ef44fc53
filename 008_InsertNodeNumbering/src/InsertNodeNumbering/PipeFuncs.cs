/*
 * Handles pipe lengths between numbered nodes in AutoCAD and temporarily hides the decorative pipe
 * polylines. A length is either typed by the user or summed from picked Line and Polyline
 * entities, then converted by the given Unit. GetPipesLenghtBetweenNodes collects picks in a loop,
 * highlighting each one, then unhighlights them all and totals them through
 * CalculatePipeLenghtBetweenNodes. Hide returns the ids it made invisible, and Show expects that
 * same collection back to restore them, so the two are called as a pair.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using PelnoFen;
using System;
using System.Collections.Generic;
using PelnoFen.Enums;

namespace InsertNodeNumbering
{
    public class Pipe
    {

        /// <summary>
        /// nodeNumbers must hold at least two entries, because indexes 0 and 1 go into the prompt
        /// text; zero is accepted and negative input is refused by the prompt.
        /// </summary>
        public static double LenghtBetweenDoubleNodes(List<string> nodeNumbers, Document doc, Unit unit)
        {
            PromptDoubleOptions promptPipeLenghtOpts = new PromptDoubleOptions($"\nInsert pipe(s) lenght between {nodeNumbers[0]} and {nodeNumbers[1]} in double nodes");
            promptPipeLenghtOpts.AllowNegative = false;
            promptPipeLenghtOpts.AllowZero = true;
            var pipeLenght = doc.Editor.GetDouble(promptPipeLenghtOpts);

            var value = pipeLenght.Value;
            if (unit == Unit.Millimeters)
            {
            }
            else if (unit == Unit.Inch)
            {
                // For Inch the entered value is divided by 12, so 30 becomes 2.5; Millimeters and
                // any other unit keep the value as entered, and the result is rounded to two
                // decimals.
                value = value / 12;
            }
            return Math.Round(value, 2);
        }

        //get pipe's lenght between nodes
        public static double GetPipesLenghtBetweenNodes(string previousNodeName, string currentNodeName, Document doc, Unit unit)
        {
            Database db = doc.Database;
            Editor ed = doc.Editor;
            var ocollections = new ObjectIdCollection();

            double pipeLenght = 0;

            // Repeats one pick per pass until the user picks the keyword, presses Enter on an
            // empty prompt (allowed through AllowNone) or cancels.
            while (true)
            {
                using (OpenCloseTransaction trans = db.TransactionManager.StartOpenCloseTransaction())
                {
                    // Ask the user set objects to fill
                    PromptEntityOptions entityOptions = new PromptEntityOptions($"\nSelect pipe(s) between {previousNodeName} and {currentNodeName} ");
                    entityOptions.SetRejectMessage("\nUnknown object");
                    entityOptions.SetMessageAndKeywords($"\nSelect pipe(s) between {previousNodeName} and {currentNodeName} or [InsertLenght]", "InsertLenght");
                    entityOptions.AddAllowedClass(typeof(Line), true);
                    entityOptions.AddAllowedClass(typeof(Polyline), true);
                    entityOptions.AllowNone = true;
                    entityOptions.AllowObjectOnLockedLayer = true;

                    PromptEntityResult entityResult = ed.GetEntity(entityOptions);

                    ///Return the keyword selected from the User
                    //Insert Lenght keyword
                    if (entityResult.Status == PromptStatus.Keyword)
                    {
                        // The typed value is added to pipeLenght and the method returns from
                        // inside the loop, so the unhighlighting, summing and unit conversion
                        // after the loop do not run on this path.
                        PromptDoubleResult pRes = ed.GetDouble("\nInsert pipe(s) lenght between " + previousNodeName + " and " + currentNodeName);
                        pipeLenght += pRes.Value;
                        return pipeLenght;
                    }
                    // Each picked entity is highlighted so the user can see what has been chosen
                    // so far; picking the same entity twice adds its id twice, and its length is
                    // counted twice.
                    if (entityResult.ObjectId != ObjectId.Null)
                    {
                        Entity ent = trans.GetObject(entityResult.ObjectId, OpenMode.ForRead) as Entity;
                        ent.Highlight();
                        ed.UpdateScreen();
                    }
                    if (entityResult.Status == PromptStatus.OK)
                    {
                        ocollections.Add(entityResult.ObjectId);
                    }
                    else //if User pressed Right click, break
                    if (entityResult.Status == PromptStatus.Cancel || entityResult.Status == PromptStatus.None)
                    { break; } //breaks the loop
                    //Commit the transaction
                    trans.Commit();
                }
            }

            // Every collected entity is unhighlighted, each in its own short transaction, before
            // the lengths are read.
            foreach (ObjectId id in ocollections)
            {
                using (OpenCloseTransaction trans = db.TransactionManager.StartOpenCloseTransaction())
                {
                    Entity ent = trans.GetObject(id, OpenMode.ForRead) as Entity;
                    ent.Unhighlight();
                    ed.UpdateScreen();
                    trans.Commit();
                }
            }

            // The sum runs only when something was picked; otherwise pipeLenght stays 0 and the
            // method returns 0.
            if (ocollections.Count > 0)
                pipeLenght = CalculatePipeLenghtBetweenNodes(ocollections, pipeLenght, db);

            var value = pipeLenght;
            if (unit == Unit.Millimeters)
            {
            }
            else if (unit == Unit.Inch)
            {
                value = value / 12;
            }
            return Math.Round(value, 2);
        }

        /// <summary>
        /// Adds the Length of each Line or Polyline onto the starting pipeLenght and ignores other
        /// entity types; for example, 1.234 + 2.5 = 3.734 is rounded to 3.73 here, and the caller
        /// rounds again after the unit conversion.
        /// </summary>
        private static double CalculatePipeLenghtBetweenNodes(ObjectIdCollection pipeIds, double pipeLenght, Database db)
        {
            foreach (ObjectId id in pipeIds)
            {
                using (OpenCloseTransaction trans = db.TransactionManager.StartOpenCloseTransaction())
                {
                    var entity = trans.GetObject(id, OpenMode.ForRead) as Entity;
                    if (entity is Line oLine)
                    {
                        var oLineLength = oLine.Length;
                        pipeLenght += oLineLength;
                    }
                    else if (entity is Polyline oPolyLine)
                    {
                        var oPolylineLength = oPolyLine.Length;
                        pipeLenght += oPolylineLength;
                    }
                }
            }
            pipeLenght = Math.Round(pipeLenght, 2);
            return pipeLenght;
        }

    }

    public class PrettyPipe
    {
        /// <summary>
        /// The static Hide and Show methods do not read this instance property; they pass their ids
        /// through return values instead.
        /// </summary>
        public ObjectIdCollection HideObjIds { get; set; } = new ObjectIdCollection();
        /// <summary>
        /// The filter uses DXF group 0 (entity type LWPOLYLINE) and group 8 (layer NSVPrettyPipe)
        /// across the whole drawing; a failed or empty selection leaves an empty id array, so
        /// nothing is hidden.
        /// </summary>
        public static ObjectIdCollection Hide(Document doc)
        {
            Database db = doc.Database;
            ///Select all jigPrettyPipe from the drawing
            PromptSelectionResult promptSelResult = doc.Editor.SelectAll(new SelectionFilter(
                             new TypedValue[] {
                                          new TypedValue(0, "LWPOLYLINE"),
                                          new TypedValue(8, "NSVPrettyPipe")
                             }));
            ObjectId[] docObjIds = new ObjectId[0];
            if (promptSelResult.Status == PromptStatus.OK)
                docObjIds = promptSelResult.Value.GetObjectIds();

            //Iterate the vectors and hides the required ones
            ObjectIdCollection hideObjIds = new ObjectIdCollection();
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord btr = (BlockTableRecord)trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);

                foreach (ObjectId id in docObjIds)
                {
                    Entity dEnt = (Entity)trans.GetObject(id, OpenMode.ForWrite);
                    // Only visible entities are hidden and recorded, so entities that were already
                    // hidden are not returned and Show will leave them hidden.
                    if (dEnt.Visible == true)
                    {
                        dEnt.Visible = false;
                        hideObjIds.Add(id);
                    }
                }
                // The graphics flush and screen update make the change visible right away, before
                // the transaction commits.
                db.TransactionManager.QueueForGraphicsFlush();
                doc.Editor.UpdateScreen();
                trans.Commit();
                return hideObjIds;
            }
        }
        /// <summary>
        /// Returns the same collection it was given; an entity is made visible only if it is still
        /// on NSVPrettyPipe and still hidden, so one moved to another layer in the meantime stays
        /// invisible.
        /// </summary>
        public static ObjectIdCollection Show(Document doc, ObjectIdCollection hideObjIds)
        {
            Database db = doc.Database;

            //Show entities
            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord btr = (BlockTableRecord)trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);

                foreach (ObjectId id in hideObjIds)
                {
                    Entity dEnt = (Entity)trans.GetObject(id, OpenMode.ForWrite);
                    if (dEnt.Layer == "NSVPrettyPipe")
                        if (dEnt.Visible == false)
                            dEnt.Visible = true;
                }
                db.TransactionManager.QueueForGraphicsFlush();
                doc.Editor.UpdateScreen();
                trans.Commit();
                return hideObjIds;
            }

        }


    }
}
