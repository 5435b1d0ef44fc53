/*
 * Registers the AutoCAD commands NIC, NBP, NASE and NPG. Each starts with Initialize.INITIALIZE
 * and quietly ends if that throws, then prints any later error message to the editor instead of
 * letting it escape. NIC reads its connection type from the shared InputData that RiserSetupForm
 * fills, and places connections in a loop until the user stops picking. NBP and NPG each do their
 * drawing work inside one transaction. NASE hands the whole job to Exploder in three steps.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NorbeDor;
using NSVLibUtils;
using NSVLibUtils.To3dPipe;
using PelnoFen.Enums;
using Pipe;
using PipeApp.AutoSprinkExploder;
using QuikGraph;
using System;
using System.Collections.Generic;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Exception = System.Exception;

[assembly: CommandClass(typeof(PipeApp.CommandClass))]

namespace PipeApp
{
    public class CommandClass
    {
        /// <summary>
        /// Typing NIC asks the connection in RiserSetupForm, then places one at each picked point on a pipe:
        /// a riser nipple (or look-down elbow), or a sprig, drop or flexible hose at a sprinkler, labelled.
        /// Snapping is kept to sprinklers, valves and the sprinkler pipe lines while picking. Enter ends.
        /// </summary>
        [CommandMethod("NIC")]
        public void InsertConnection()
        {
            // When INITIALIZE throws, the command ends without any message; every command here
            // starts with the same guard.
            try
            {
                Initialize.INITIALIZE(AppsNames.NSVTools_Commands);
            }
            catch (Exception)
            {
                return;
            }
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;

            RiserSetupForm riserSetupForm = new RiserSetupForm();
            // InputData.ConnectionType, read in the loop below, comes from this dialog, so the
            // loop runs only after the user confirms it.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(riserSetupForm);
            if (!riserSetupForm.OK)
            {
                return;
            }

            // The using declaration disposes sprinklerSnap on every exit from the method,
            // including the return when picking ends.
            Overrule.Overruling = true;
            using SprinklerSnap sprinklerSnap = new SprinklerSnap();
            // The first riser nipple at a junction asks which pipe is on top; the later ones take the side branch as top.
            bool isFirstTime = true;
            // The loop ends only when a point prompt does not return OK, such as on Enter or Esc.
            // A failure for one point is printed and the next pick follows.
            while (true)
            {
                PromptPointResult pickedPoint = ed.GetPoint("\nSelect connection point on pipe");
                if (pickedPoint.Status != PromptStatus.OK)
                {
                    return;
                }
                try
                {
                    List<IPipe> pipes = new PipeFinder().FindPipe(pickedPoint.Value);
                    // Only the riser nipple receives isFirstTime; every other connection type goes
                    // through SprinklerConnection.
                    BlockReference connection = InputData.ConnectionType == ConnectionType.RN
                        ? new RiserNipple(pickedPoint.Value, pipes, isFirstTime).GetBlock()
                        : new SprinklerConnection(pickedPoint.Value, pipes).GetBlock();
                    // A null block places nothing and leaves isFirstTime unchanged.
                    if (connection == null)
                    {
                        ed.WriteMessage("\nNo sprinkler at the pipe end");
                        continue;
                    }
                    AttributeAssigner.Assign(connection);
                    // The flag clears only after a connection is placed and labelled, so a failed
                    // first pick still counts as the first.
                    isFirstTime = false;
                }
                catch (Exception ex)
                {
                    ed.WriteMessage("\n" + ex.Message);
                }
            }
        }

        /// <summary>
        /// Typing NBP places the two break marks on a picked pretty pipe where the cursor puts them.
        /// </summary>
        [CommandMethod("NBP")]
        public void BreakPipe()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.NSVTools_Commands);
            }
            catch (Exception)
            {
                return;
            }
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            PromptEntityOptions pipeOptions = new PromptEntityOptions("\nSelect pipe to break");
            pipeOptions.SetRejectMessage("\nSelected object is not a pipe");
            // The true flag accepts only Polyline itself, not classes derived from it; anything
            // else gets the reject message.
            pipeOptions.AddAllowedClass(typeof(Polyline), true);
            PromptEntityResult pipe = ed.GetEntity(pipeOptions);
            if (pipe.Status != PromptStatus.OK)
            {
                return;
            }
            try
            {
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    JigBreakPipe jigBreakPipe = new JigBreakPipe((Polyline)tr.GetObject(pipe.ObjectId, OpenMode.ForRead));
                    // Returning here disposes the transaction uncommitted, so a cancelled drag
                    // adds nothing to the drawing.
                    if (jigBreakPipe.Move().Status != PromptStatus.OK)
                    {
                        return;
                    }
                    // Both break marks are appended to the current space and registered with the
                    // transaction before the commit that keeps them.
                    var space = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);
                    foreach (BlockReference breakMark in new[] { jigBreakPipe.BlkRefPair.Item1, jigBreakPipe.BlkRefPair.Item2 })
                    {
                        space.AppendEntity(breakMark);
                        tr.AddNewlyCreatedDBObject(breakMark, true);
                    }
                    tr.Commit();
                }
            }
            catch (Exception ex)
            {
                ed.WriteMessage("\n" + ex.Message);
            }
        }

        /// <summary>
        /// Typing NASE cleans a drawing imported from AutoSprink: its pipe blocks become pipe lines with their
        /// data, then the picked fittings are removed.
        /// </summary>
        [CommandMethod("NASE")]
        public void AutoSprinkImport()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.NSVTools_Commands);
            }
            catch (Exception)
            {
                return;
            }
            try
            {
                // The three steps run in this order; if one throws, the later ones do not run and
                // the message is printed.
                Exploder exploder = new Exploder();
                exploder.RemovePipes();
                exploder.DrawObjects();
                exploder.RemoveFittings();
            }
            catch (Exception ex)
            {
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n" + ex.Message);
            }
        }

        /// <summary>
        /// Typing NPG redraws the selected pipe lines as a pipe graph: one line for each pipe, carrying the
        /// data its line held (NSVRobot XData, "Not Set" where it held none).
        /// </summary>
        [CommandMethod("NPG")]
        public void DrawPipeGraph()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.NSVTools_Commands);
            }
            catch (Exception)
            {
                return;
            }
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            // Only LINE entities on the PIPE layer can be selected.
            SelectionFilter pipeFilter = new SelectionFilter(new[]
            {
                new TypedValue((int)DxfCode.Start, "LINE"),
                new TypedValue((int)DxfCode.LayerName, NSVLayers.PIPE.ToString())
            });
            PromptSelectionResult selection = ed.GetSelection(new PromptSelectionOptions { MessageForAdding = "\nSelect pipes" }, pipeFilter);
            if (selection.Status != PromptStatus.OK)
            {
                return;
            }
            try
            {
                BidirectionalGraph<PipeNode, PipeEdge> graph = new BidirectionalGraph<PipeNode, PipeEdge>();
                Dictionary<Point3d, PipeNode> nodes = new Dictionary<Point3d, PipeNode>();
                // A node is created once for each distinct end point key, so lines sharing an end
                // point join at one node. For example, lines (0,0)–(10,0) and (10,0)–(10,5) give
                // three nodes and two edges.
                PipeNode NodeAt(Point3d point)
                {
                    if (!nodes.TryGetValue(point, out PipeNode node))
                    {
                        graph.AddVertex(nodes[point] = node = new PipeNode { Point = point });
                    }
                    return node;
                }
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId id in selection.Value.GetObjectIds())
                    {
                        Line line = (Line)tr.GetObject(id, OpenMode.ForRead);
                        string Read(string key) => XDataUtil.ReadXData(tr, id, NSVRegAppNames.NSVRobot.ToString(), key);
                        // isMain is true only when the stored text equals bool.ToString() of true,
                        // that is "True"; any other text gives false.
                        graph.AddEdge(new PipeEdge(NodeAt(line.StartPoint), NodeAt(line.EndPoint))
                        {
                            isMain = Read("ismain") == true.ToString(),
                            size = Read("size"),
                            dia = Read("dia"),
                            cFactor = Read("cFactor"),
                            material = Read("material"),
                            LineObjID = id
                        });
                    }
                    tr.Commit();
                }
                // The graph is drawn after the reading transaction has committed.
                new PipeGraphDrawer(graph).DrawGraph();
            }
            catch (Exception ex)
            {
                ed.WriteMessage("\n" + ex.Message);
            }
        }
    }
}
