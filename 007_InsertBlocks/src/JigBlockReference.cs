/*
 * Drags a block reference under the cursor so the user can pick its insertion point and turn it in
 * 90-degree steps before it is placed. Move drives the Editor's drag, which calls Sampler to read
 * the cursor point and Update to move the reference there. A Left or Right keyword rotates the
 * reference and restarts the drag, and an accepted point appends the reference to the current
 * space in its own transaction. The status that Move returns tells callers whether a point was
 * placed, Enter was pressed, or the drag was cancelled.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using System;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Entity = Autodesk.AutoCAD.DatabaseServices.Entity;

namespace InsertBlocks
{
    public class JigBlockReference : EntityJig
    {
        /// <summary>
        /// This is the last accepted cursor point and starts at the origin, so a first sample
        /// exactly at the origin reports no change.
        /// </summary>
        protected Point3d dragPoint;
        protected BlockReference blkRef;
        public JigBlockReference(BlockReference br)
            : base(br)
        {
            br.Layer = "BRAVOTRALayout";
            blkRef = br;
        }
        public PromptStatus Move()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            PromptResult pr;
            do
            {
                pr = doc.Editor.Drag(this);

                // A keyword ends the current Drag call; the loop condition starts a new drag with
                // the rotated reference.
                if (pr.Status == PromptStatus.Keyword)
                {
                    if (pr.StringResult == "Left")
                        blkRef.Rotation = (blkRef.Rotation) + (Math.PI / 2);
                    else
                        blkRef.Rotation = (blkRef.Rotation) - (Math.PI / 2);
                }
                else if (pr.Status == PromptStatus.OK)
                {
                    // The reference is committed right away so that callers can use its ObjectId
                    // once Move returns OK.
                    using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord btr = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                        btr.AppendEntity(blkRef);
                        tr.AddNewlyCreatedDBObject(blkRef, true);
                        tr.Commit();
                    }
                }
            }
            while (pr.Status == PromptStatus.Keyword);

            return pr.Status;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            JigPromptPointOptions opts = new JigPromptPointOptions("\nSpecify destination point or rotate 90° [Left/Right]: ", "Left Right");
            // Null responses are accepted so that Enter ends the drag with status None instead of
            // cancelling it.
            opts.UserInputControls = UserInputControls.GovernedByOrthoMode | UserInputControls.NullResponseAccepted;

            PromptPointResult ppr = prompts.AcquirePoint(opts);
            // Check if it has changed
            if (dragPoint.IsEqualTo(ppr.Value))
            {
                return SamplerStatus.NoChange;
            }
            else if (ppr.Status == PromptStatus.Keyword)
            {
                return SamplerStatus.NoChange;
            }
            else if (ppr.Status == PromptStatus.OK)
            {
                dragPoint = ppr.Value;
                return SamplerStatus.OK;
            }
            else if (ppr.Status == PromptStatus.None)
            {
                // Enter leaves the position unchanged and lets Drag return None to Move.
                return SamplerStatus.OK;
            }
            else
            {
                return SamplerStatus.Cancel;
            }
        }

        protected override bool Update()
        {
            blkRef.Position = dragPoint;
            return true;
        }
    }
}
