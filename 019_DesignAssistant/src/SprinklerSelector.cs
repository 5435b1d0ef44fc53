/*
 * Lets the user build a set of sprinkler block references in an interactive loop and finds the
 * room that surrounds them. Each pick toggles a block in or out of GetObjectIds, with
 * highlighting. The first pick also looks up the walls and soffits, which later feed the room
 * centroid and the select-similar search. Keywords either clear the set and raise
 * FormLoader.ShowForm, or replace the set with every block of the same name crossing the room
 * outline. Highlighting is undone and the transaction committed on every exit.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using MessageBox = System.Windows.Forms.MessageBox;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Design_Assistant
{
    public class SprinklerSelector
    {

        /// <summary>
        /// Picked ids in pick order. The last one is the template for select similar, and a
        /// successful select similar replaces the whole collection.
        /// </summary>
        public ObjectIdCollection GetObjectIds = new ObjectIdCollection();

        /// <summary>
        /// Only valid once SelectOnScreen has stored WallsAndSoffit; before that the property reads
        /// through a null reference.
        /// </summary>
        public Point3d WallsCentroid => WallsAndSoffit.RoomWalls.Region.Centroid();
        public WallsAndSoffits WallsAndSoffit { get; private set; }

        /// <summary>
        /// Returns true when the user ends with Enter or a select-similar search succeeds, and
        /// false on cancel or when the room lookup fails. Search errors are thrown.
        /// </summary>
        public bool SelectOnScreen()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            var options = new PromptEntityOptions("\nSelect a sprinkler block reference:");
            options.SetRejectMessage("\nSprinkler must be a block reference!");
            options.AddAllowedClass(typeof(BlockReference), true);
            options.AllowNone = true;
            options.Keywords.Add("Input change");
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                try
                {
                    PromptEntityResult res;
                    do
                    {
                        // The second keyword is added only once, after the first pick. From then
                        // on it is shown and enabled only while the set is not empty, so
                        // GetObjectIds always has a last item when that keyword is chosen.
                        if (GetObjectIds.Count > 0 && options.Keywords.Count == 1)
                        {
                            options.Keywords.Add("Select similar");
                            options.AppendKeywordsToMessage = true;
                            options.Keywords[0].Enabled = true;
                            options.Keywords[0].Visible = true;
                        }
                        if (GetObjectIds.Count == 0 && options.Keywords.Count > 1)
                        {
                            options.Keywords[1].Visible = false;
                            options.Keywords[1].Enabled = false;
                        }
                        else if (GetObjectIds.Count > 0 && options.Keywords.Count > 1)
                        {
                            options.Keywords[1].Visible = true;
                            options.Keywords[1].Enabled = true;
                        }
                        res = ed.GetEntity(options);

                        if (res.Status == PromptStatus.Keyword)
                        {
                            // Input empties the set and raises the form flag; the loop then keeps
                            // prompting.
                            if (res.StringResult == "Input")
                            {
                                GetObjectIds.Clear();
                                FormLoader.ShowForm = true;
                            }
                            else if (res.StringResult == "Select")
                            {
                                BlockReference br = tr.GetObject(GetObjectIds[GetObjectIds.Count - 1], OpenMode.ForRead) as BlockReference;
                                SelectionFilter filter = new SelectionFilter(new[] { new TypedValue((int)DxfCode.BlockName, br.Name) });

                                try
                                {
                                    // The room is looked up from the template block only if no
                                    // earlier pick found it. If the lookup yields null, the branch
                                    // does nothing and the prompt repeats.
                                    if (WallsAndSoffit == null)
                                        WallsAndSoffit = WallsAndSoffitFinder.Find(br.Position, true, true);

                                    Point3dCollection points = new Point3dCollection();
                                    if (WallsAndSoffit is not null)
                                    {
                                        // The room polyline's vertices form the crossing polygon,
                                        // and the filter keeps only blocks whose name matches the
                                        // template. For example, a room with four corners gives a
                                        // four-point polygon.
                                        for (int j = 0; j < WallsAndSoffit.RoomWalls.Polyline.NumberOfVertices; j++)
                                        {
                                            points.Add(WallsAndSoffit.RoomWalls.Polyline.GetPoint3dAt(j));
                                        }

                                        PromptSelectionResult psr = ed.SelectCrossingPolygon(points, filter);
                                        if (psr.Status != PromptStatus.OK)
                                        {
                                            GetObjectIds.Clear();
                                            throw new System.Exception("\nError during select similar sprinklers!");
                                        }

                                        GetObjectIds = new ObjectIdCollection(psr.Value.GetObjectIds());
                                        return true;
                                    }
                                }
                                catch (System.Exception e)
                                {
                                    // Failures are rethrown as a plain exception carrying only the
                                    // message.
                                    throw new System.Exception(e.Message);
                                }
                            }
                        }

                        else if (res.Status == PromptStatus.OK)
                        {
                            BlockReference br;
                            //if already contains, remove - delete sprinkler from selection
                            if (GetObjectIds.Contains(res.ObjectId))
                            {
                                GetObjectIds.Remove(res.ObjectId);
                                br = tr.GetObject(res.ObjectId, OpenMode.ForWrite) as BlockReference;
                                br.Unhighlight();
                            }
                            else
                            {
                                br = tr.GetObject(res.ObjectId, OpenMode.ForWrite) as BlockReference;
                                br.Highlight();
                                GetObjectIds.Add(res.ObjectId);
                            }

                            //if we didn't retrieve walls we should it for once
                            if (WallsAndSoffit == null)
                            {
                                // The room comes from the position of the block just picked, so
                                // later picks are assumed to lie in the same room.
                                try
                                {
                                    WallsAndSoffit = WallsAndSoffitFinder.Find(br.Position, true, true);
                                }
                                catch (System.Exception e)
                                {
                                    // An ArgumentException ends the selection quietly; any other
                                    // failure shows a message before returning false.
                                    if (e.GetType() == typeof(ArgumentException))
                                    {
                                        return false;
                                    }
                                    MessageBox.Show("Couldn't detect defined BRAVOTRAWalls & Soffits, define your walls and soffits and then continue");
                                    WallsAndSoffits structure = new WallsAndSoffits(true, null, false);
                                    return false;
                                }
                            }
                        }
                    } while (res.Status == PromptStatus.OK || res.Status == PromptStatus.Keyword);

                    // Enter (None, allowed by AllowNone) returns true; cancel, error and any other
                    // status return false.
                    return res.Status == PromptStatus.None;
                }
                finally
                {
                    // Every id still in the set is opened for write to remove its highlight, and
                    // the commit runs even when the try block throws.
                    if (GetObjectIds.Count > 0)
                    {
                        for (int i = 0; i < GetObjectIds.Count; i++)
                        {
                            var br = tr.GetObject(GetObjectIds[i], OpenMode.ForWrite) as BlockReference;
                            br.Unhighlight();
                        }
                    }
                    tr.Commit();
                }
            }
        }
    }
}
