using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.GraphicsInterface;

namespace PlanPrep.CeilingHatchCode
{
    /// <summary>
    /// CAD type extensions for showing tooltip when moving an entity
    /// </summary>
    public class MyCommands
    {
        /// <summary>
        /// Command entry point; any error from setting up or running the jig is written to the
        /// command line instead of being thrown.
        /// </summary>
        [CommandMethod("tstmove")]
        public static void RunMyCommand()
        {
            Document dwg = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            Editor ed = dwg.Editor;

            try
            {
                TooltipMovingJig tmJig = new TooltipMovingJig(dwg);
                tmJig.MoveEntity();

            }
            catch (System.Exception ex)
            {
                ed.WriteMessage("\nInitializing error:\n" + ex.Message + "\n");
            }
        }

    }

    /// <summary>
    /// Tooltip moving jig class
    /// </summary>
    public class TooltipMovingJig
    {
        Document _dwg;
        Editor _ed;
        Entity _ghost = null;
        Entity _entity;
        Point3d _basePoint = Point3d.Origin;
        Point3d _mousePoint = Point3d.Origin;
        TransientManager _tsManager = TransientManager.CurrentTransientManager;

        /// <summary>
        /// Constructor
        /// </summary>
        public TooltipMovingJig(Document dwg)
        {
            _dwg = dwg;
            _ed = dwg.Editor;
        }
        /// <summary>
        /// Move the selected entity
        /// </summary>
        public void MoveEntity()
        {
            // Select the entity for moving
            ObjectId entId;
            // Picking the entity is enough; if the base-point prompt is cancelled, the pick point
            // becomes the base point.
            if (!SelectEntity(out entId, out _basePoint))
            {
                return;
            }

            // Food for jig
            _mousePoint = _basePoint;
            using (Transaction tr = _dwg.TransactionManager.StartTransaction())
            {
                // Get the entity object
                _entity = (Entity)tr.GetObject(entId, OpenMode.ForRead);
                // The highlight is removed in the finally, so a cancel or an error does not leave
                // the entity highlighted.
                _entity.Highlight();
                // Prepare jig
                try
                {
                    // Get the destination point by jig
                    Point3d destPoint;
                    if (GetDestinationPoint(out destPoint))
                    {
                        // Calculate the offset vector
                        Matrix3d displacement = Matrix3d.Displacement(_basePoint.GetVectorTo(destPoint));

                        // Move entity by the matrix
                        _entity.UpgradeOpen();
                        // The entity is upgraded to write only once a destination has been
                        // accepted; on cancel it stays open for read and the commit changes
                        // nothing.
                        _entity.TransformBy(displacement);
                    }
                }
                finally
                {
                    _entity.Unhighlight();
                }

                tr.Commit();
            }
        }

        /// <summary>
        /// Select entity to move
        /// </summary>
        bool SelectEntity(out ObjectId entId, out Point3d basePoint)
        {
            // Default value
            entId = ObjectId.Null;
            basePoint = Point3d.Origin;

            // Select the entity
            PromptEntityResult res = _ed.GetEntity("\nSelect entity to move:");

            if (res.Status == PromptStatus.OK)
            {
                entId = res.ObjectId;
                basePoint = res.PickedPoint;

                // Select the base point
                PromptPointOptions ppo = new PromptPointOptions("\nSelect base point:");
                PromptPointResult ppr = _ed.GetPoint(ppo);
                if (ppr.Status == PromptStatus.OK)
                {
                    basePoint = ppr.Value;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Create the ghost entity for moving
        /// </summary>
        void CreateMovingGhost()
        {
            ClearMovingGhost();
            // A fresh clone is made on every mouse move and the previous one is removed first, so
            // only one preview copy is on screen at a time.
            _ghost = _entity.Clone() as Entity;
            _ghost.ColorIndex = 2;
            Matrix3d displacement = Matrix3d.Displacement(_basePoint.GetVectorTo(_mousePoint));
            _ghost.TransformBy(displacement);
            // Colour index 2 sets the preview apart from the real entity; the empty viewport
            // collection goes with the DirectTopmost mode.
            _tsManager.AddTransient(_ghost, TransientDrawingMode.DirectTopmost, 128, new IntegerCollection());
        }

        /// <summary>
        /// Clear the ghost entity
        /// </summary>
        void ClearMovingGhost()
        {
            if (_ghost != null)
            {
                _tsManager.EraseTransient(_ghost, new IntegerCollection());
                // The clone is kept outside the database, so it is disposed here after being taken
                // off the screen.
                _ghost.Dispose();
                _ghost = null;
            }
        }

        /// <summary>
        /// Jigging
        /// </summary>
        bool GetDestinationPoint(out Point3d destPoint)
        {
            // Default value
            destPoint = Point3d.Origin;
            bool OK = false;

            // Prepare PromptPointOptions
            PromptPointOptions opt = new PromptPointOptions("Move to:");
            opt.UseBasePoint = true;
            opt.BasePoint = _basePoint;
            opt.UseDashedLine = true;

            // Lock the pickbox for jigging
            int pickboxSize = Convert.ToInt32(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("PICKBOX"));
            bool pickboxChanged = false;
            // A minimum pickbox of 10 makes hovering easier to hit; the old size is restored in
            // the finally.
            if (pickboxSize < 10)
            {
                Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("PICKBOX", 10);
                pickboxChanged = true;
            }

            // Use forced pick 
            //this allows us to display the tooltip before clicking
            int startPermit = _ed.TurnForcedPickOn();

            // The handler redraws the ghost and the tooltip on every cursor move while the prompt
            // is active.
            _ed.PointMonitor += new PointMonitorEventHandler(Editor_PointMonitor);

            PromptPointResult ppr;
            try
            {
                ppr = _ed.GetPoint(opt);
                if (ppr.Status == PromptStatus.OK)
                {
                    destPoint = ppr.Value;
                    OK = true;
                }
            }
            finally
            {
                // Cleanup runs whether the prompt finished, was cancelled or threw, so the ghost,
                // the handler, forced pick and the pickbox size never outlive the prompt.
                ClearMovingGhost();

                _ed.PointMonitor -= new PointMonitorEventHandler(Editor_PointMonitor);

                int endPermit = _ed.TurnForcedPickOff();
                // Forced pick is turned off until the counter is back below its starting value,
                // undoing every turn-on this jig made.
                while (endPermit > startPermit - 1)
                {
                    endPermit = _ed.TurnForcedPickOff();
                }

                if (pickboxChanged)
                {
                    Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("PICKBOX", pickboxSize);
                }
            }

            return OK;
        }

        /// <summary>
        /// Point monitor event handler
        /// </summary>
        void Editor_PointMonitor(object sender, PointMonitorEventArgs e)
        {
            // The ghost is redrawn before the picked-entity checks, so it follows the cursor even
            // when nothing is under it.
            _mousePoint = e.Context.RawPoint;
            // Draw the ghost entity
            CreateMovingGhost();

            // Get picked entities
            FullSubentityPath[] paths = e.Context.GetPickedEntities();
            if (paths == null || paths.Length == 0)
            {
                return;
            }
            // Only the first object id of the first picked path is named in the tooltip.
            ObjectId[] entIds = paths[0].GetObjectIds();
            if (entIds == null || entIds.Length == 0)
            {
                return;
            }

            //Append default tooltip by entity class
            string tooltip = GetDefaultTooltip(entIds[0]);

            //Append default tooltip to tooltipText
            e.AppendToolTipText(tooltip);
        }

        /// <summary>
        /// Get default tooltip from entity ID
        /// </summary>
        string GetDefaultTooltip(ObjectId entId)
        {
            //Append default tooltip by entity class
            return "\nMove to/close to:" + entId.ObjectClass.DxfName.ToUpper();
        }

    }

}
