/*
 * Replaces pipe blocks in the active drawing with plain line segments and erases fitting blocks
 * the user picks. RemovePipes selects every block reference, keeps those whose "Category"
 * attribute is "Pipe", explodes each one and copies its lines into an instance list. Each copy is
 * tagged with extended data (type, the InputData main flag, a normalized diameter) and put on the
 * PIPE layer, and the source block is erased. The list only reaches the drawing when DrawObjects
 * is called later on the same instance. RemoveFittings runs its own pick loop and does not depend
 * on that list.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Application;
using PelnoFen;
using NSVLibUtils;
using Pipe;
using Transaction = Autodesk.AutoCAD.DatabaseServices.Transaction;

namespace PipeApp.AutoSprinkExploder {
    public class Exploder {
        /// <summary>
        /// Captured once, when the object is constructed, so later document switches are not
        /// followed.
        /// </summary>
        private Document _doc = AcadApp.DocumentManager.MdiActiveDocument;

        /// <summary>
        /// Lines collected across RemovePipes calls; DrawObjects does not clear it, so repeated
        /// calls keep appending.
        /// </summary>
        private List<Line> _pipeCenterLines = new List<Line>();

        public void RemovePipes()
        {
            // DXF start code "INSERT" limits the selection to block references.
            var filter = new SelectionFilter(
        new[] {
            new TypedValue((int)DxfCode.Start, "INSERT")
        });
            var pr = _doc.Editor.SelectAll(filter);
            // If the selection fails or finds nothing, the method returns with no changes.
            if (pr.Status != PromptStatus.OK)
            {
                return;
            }
            // Marks where this call's lines begin, so a failure can remove only those lines.
            int startCount = _pipeCenterLines.Count;
            using (var trans = _doc.Database.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in pr.Value.GetObjectIds())
                {
                    // We just made the assumption that id is a blockreference
                    var brCadObj = (BlockReference)trans.GetObject(id, OpenMode.ForWrite);
                    // Read the attribute for pipe or Fitting
                    var attDictionary = AttributeUtils.GetBlockRefAttribute(id);
                    // Blocks with no Category attribute, or another category, are left untouched
                    // even though they were opened for write.
                    if (attDictionary.TryGetValue("Category", out string category) && category == "Pipe")
                    {
                        var explodedLines = new List<Line>();
                        var entities = new DBObjectCollection();
                        var size = attDictionary["Size"];
                        try
                        {
                            // The size is normalized before exploding, so an unparsable size stops
                            // processing before any lines from this block are collected.
                            size = FixDiameters(size);
                        }
                        catch (Exception)
                        {
                            // Drops the lines added during this call; returning without Commit
                            // aborts the transaction, so blocks already erased in this call are
                            // restored.
                            _pipeCenterLines.RemoveRange(startCount, _pipeCenterLines.Count - startCount);
                            _doc.Editor.WriteMessage("\nInvalid pipe size: " + size);
                            return;
                        }
                        brCadObj.Explode(entities);
                        foreach (var entity in entities)
                        {
                            if (entity is Line line)
                            {
                                // Only the endpoints are copied, so the layer and other properties
                                // of the exploded line are not carried over.
                                Line newLine = new Line( line.StartPoint, line.EndPoint);

                                var state = new Dictionary<string, string>
                                    {{"type", "pipe"},{"ismain", InputData.IsDrawingMain.ToString() },
                                    { "dia",FixDiameters(attDictionary["Size"])} };
                                XDataUtil.SetXdata(trans, newLine, Enums.NSVRegAppNames.NSVRobot.ToString(), state);
                                newLine.Layer = Enums.NSVLayers.PIPE.ToString();
                                explodedLines.Add(newLine);
                            }
                        }
                        // explode also returns lines that are not pipe segments,
                        // so the shortest exploded line is dropped

                        explodedLines=explodedLines.OrderBy(item => item.Length).ToList();
                        // A block that explodes to a single line keeps that line.
                        if (explodedLines.Count > 1)
                        {
                            explodedLines.Remove(explodedLines.First()); //remove first, 
                        }
                        _pipeCenterLines.AddRange(explodedLines);

                        //finally erase the brCadObj
                        brCadObj.Erase();
                    }
                }
                // Commit makes the erasures permanent; the new lines are not added to the database
                // here.
                trans.Commit();
            }
        }

        /// <summary>
        /// Strips inch and foot marks and turns a fraction glyph into decimals, e.g. "1½\"" becomes
        /// "1½", then 1 + 0.5 gives "1.5". Parse failures throw, and RemovePipes catches them.
        /// </summary>
        private string FixDiameters(string v)
        {
            string txt = v;
            txt = txt.Replace("\"", "");
            txt = txt.Replace("'", "");
            var cd = new Dictionary<char, double>();
            cd['¼'] = 0.25;
            cd['½'] = 0.5;
            cd['¾'] = 0.75;
            // -1 means no fraction glyph was found, so the whole text is parsed as a number.
            double dia = -1;
            foreach (var item in cd)
            {
                if (txt.Contains(item.Key))
                {
                    // Only the first matching glyph is used, and any text after it is ignored.
                    dia = double.Parse(txt.Substring(0, txt.IndexOf(item.Key)), CultureInfo.InvariantCulture) + item.Value;
                    break;
                }

            }
            if (-1 == dia)
            {
                dia = double.Parse(txt, CultureInfo.InvariantCulture);
            }

            // The invariant culture keeps '.' as the decimal separator whatever the machine's
            // locale.
            return dia.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Repeats pick, confirm and erase, each round in its own transaction, until the user
        /// cancels a prompt.
        /// </summary>
        public void RemoveFittings()
        {
            var peo = new PromptEntityOptions("\nSelect Fitting");
            peo.SetRejectMessage("\nNot a block reference!");
            // With true, only exact BlockReference entities can be picked.
            peo.AddAllowedClass(typeof(BlockReference), true);

            while (true)
            {
                var ent = _doc.Editor.GetEntity(peo);
                if (ent.Status != PromptStatus.OK) return;
                using (var trans = _doc.Database.TransactionManager.StartTransaction())
                {
                    ObjectIdCollection foundObjs = new ObjectIdCollection();

                    var br = trans.GetObject(ent.ObjectId,
                             OpenMode.ForRead) as BlockReference;
                    var bt = trans.GetObject(br.BlockTableRecord,
                                             OpenMode.ForRead) as BlockTableRecord;
                    
                    if (null == br)
                    {
                        
                        _doc.Editor.WriteMessage("\nSelected block reference is null");
                    }
                    foundObjs.Add(ent.ObjectId);
                    var pko = new PromptKeywordOptions("\nSelect similar?");
                    pko.Keywords.Add("Yes");
                    pko.Keywords.Add("No");
                    pko.Keywords.Default = "Yes";
                    var rslt = _doc.Editor.GetKeywords(pko);
                    // Cancelling here leaves the loop, and the uncommitted transaction erases
                    // nothing.
                    if (rslt.Status != PromptStatus.OK) break;
                    if (rslt.StringResult == "Yes")
                    {
                        foundObjs.Clear();
                        // Replaces the single pick with every direct reference to the same block
                        // definition, the picked one included.
                        foundObjs = bt.GetBlockReferenceIds(true, false);
                    }

                    foreach (ObjectId id in foundObjs)
                    {
                        var o = trans.GetObject(id, OpenMode.ForWrite);
                        o.Erase();
                    }
                    trans.Commit();
                }
            }

        }

        /// <summary>
        /// Hands the lines collected by RemovePipes to ObjectsUtils.DrawObjects.
        /// </summary>
        internal void DrawObjects()
        {
           
            Entity[] cadObjs = _pipeCenterLines.ToArray();
            ObjectsUtils.DrawObjects(cadObjs);
        }
    }
}
