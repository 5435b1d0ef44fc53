/*
 * Registers three AutoCAD commands that place sprinkler and valve blocks in the active drawing.
 * NIS and NID show a form that yields an unplaced block reference, then loop a JigBlockReference
 * drag. Each accepted point adds the block to the current space and prepares a fresh reference for
 * the next placement, Enter or right-click reopens the form, and Escape ends the command. NRSB
 * swaps each selected block reference for the form's chosen block, scaled so its extents diagonal
 * matches the old one, and then lets the user turn all new references in 90-degree steps. Each
 * command first calls Initialize.INITIALIZE and quits silently if it throws.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;
using NSVLibUtils;
using NorbeDor;
using PelnoFen.Enums;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

[assembly: CommandClass(typeof(InsertBlocks.CommandClass))]

namespace InsertBlocks
{
    public class CommandClass
    {
        // Method to insert different color & transparency sprinkler heads from form
        [CommandMethod("NIS")]
        public void SprinklerHeads()
        {
            try
            {
                // Any exception from this call ends the command before the document is touched,
                // and no message is shown.
                Initialize.INITIALIZE(AppsNames.BRAVOTRALuid);
            }
            catch (System.Exception)
            {
                return;
            }
            // The layer utilities are created before the try so that the finally block can reach
            // them on every exit path.
            LayerUtils layerUtils = new LayerUtils();
            Document doc = Application.DocumentManager.MdiActiveDocument;

            try
            {
                // Layers stay unlocked for the whole command; the finally block calls LockLayers
                // even after the early returns inside the loop or an error.
                layerUtils.UnlockLayers();

                // Lock document
                using DocumentLock documentLock = doc.LockDocument();

                // show sprinkler heads form
                SprinklerHeadsForm sprinklerHeadsForm = new SprinklerHeadsForm();
                // The form is modal; a null BlockToJig after it closes means nothing was chosen,
                // and the command ends.
                sprinklerHeadsForm.ShowDialog();

                BlockReference blockReference = sprinklerHeadsForm.BlockToJig;
                if (blockReference == null)
                {
                    return;
                }

                // This starting value is overwritten by the first Move; the loop repeats until a
                // drag returns Cancel.
                PromptStatus promptStatus = PromptStatus.Cancel;
                do
                {
                    blockReference.Layer = "BRAVOTRALayout";

                    JigBlockReference jigBlockReference = new JigBlockReference(blockReference);
                    // Move appends the reference to the current space only when a point is
                    // accepted. Enter gives None and Escape gives Cancel, while any other status
                    // repeats the drag with the same reference.
                    promptStatus = jigBlockReference.Move();

                    switch (promptStatus)
                    {
                        // if user has selected enter point then duplicate the same block
                        case PromptStatus.OK:
                            {
                                // The placed reference is now in the database, so it has an
                                // ObjectId to which the form's Spec attributes can be attached.
                                AttributeUtils.AssignAttributeToBlock(blockReference.ObjectId, sprinklerHeadsForm.Spec);
                                Scale3d scaleFactor = blockReference.ScaleFactors;
                                // A new reference that is not yet added, with the same block
                                // definition, position and scale, becomes the next one to drag;
                                // rotation is not copied, so it starts at angle 0.
                                blockReference = new BlockReference(blockReference.Position, blockReference.BlockTableRecord);
                                blockReference.ScaleFactors = scaleFactor;
                            }
                            break;

                        // show form again if user has selected Enter or Right Click
                        case PromptStatus.None:
                            {
                                // A fresh form is shown; cancelling it, so that BlockToJig is
                                // null, ends the command and leaves the unplaced reference unused.
                                sprinklerHeadsForm = new SprinklerHeadsForm();
                                sprinklerHeadsForm.ShowDialog();
                                blockReference = sprinklerHeadsForm.BlockToJig;
                                if (blockReference == null)
                                {
                                    return;
                                }
                            }
                            break;
                    }
                } while (promptStatus != PromptStatus.Cancel); // break on escape
            }
            catch (System.Exception ex)
            {
                // Errors are written to the command line instead of being rethrown, and the layers
                // are still relocked below.
                doc.Editor.WriteMessage("Error while adding new sprinkler!" + ex.Message);
            }
            finally
            {
                layerUtils.LockLayers();
            }
        }

        // Method to replace same type sprinkler heads with color & transparency sprinkler heads
        [CommandMethod("NRSB")]
        public void ReplaceSprinkler()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.BRAVOTRALuid);
            }
            catch (System.Exception)
            {
                return;
            }
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database database = doc.Database;
            Editor editor = doc.Editor;

            // Selection of block to replace
            TypedValue[] typedValues = new TypedValue[1];
            // The DXF start filter allows only INSERT entities, so each selected id is opened as a
            // BlockReference.
            typedValues.SetValue(new TypedValue((int)DxfCode.Start, "INSERT"), 0);
            SelectionFilter selectionFilter = new SelectionFilter(typedValues);
            PromptSelectionOptions promptSelectionOptions = new PromptSelectionOptions();
            PromptSelectionResult psr = editor.GetSelection(promptSelectionOptions, selectionFilter);
            if (psr.Status != PromptStatus.OK)
            {
                return;
            }

            // prompt for new sprinkler
            SprinklerHeadsForm sprinklerHeadsForm = new SprinklerHeadsForm("Replace");
            // The form opens in its Replace mode; only the BlockTableRecord of its BlockToJig is
            // used, as the definition for every replacement.
            sprinklerHeadsForm.ShowDialog();
            BlockReference replacementBlock = sprinklerHeadsForm.BlockToJig;
            // The ids of the new references are kept so the rotation prompt below can open them
            // again in a second transaction.
            List<ObjectId> insertedObjects = new List<ObjectId>();
            if (replacementBlock == null)
            {
                return;
            }

            // Replacement of block
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                BlockTableRecord btr = tr.GetObject(database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                foreach (ObjectId id in psr.Value.GetObjectIds())
                {
                    BlockReference br = tr.GetObject(id, OpenMode.ForWrite) as BlockReference;
                    // The diagonal of the old block's extents is measured before it is erased and
                    // becomes the size target for scaling.
                    var previousRadius = new Line(br.GeometricExtents.MinPoint, br.GeometricExtents.MaxPoint);
                    BlockReference replacedBr = new BlockReference(br.Position, replacementBlock.BlockTableRecord);
                    btr.AppendEntity(replacedBr);
                    // The new reference must be in the database before attributes can be assigned
                    // to it by ObjectId.
                    tr.AddNewlyCreatedDBObject(replacedBr, true);
                    insertedObjects.Add(replacedBr.ObjectId);
                    AttributeUtils.AssignAttributeToBlock(replacedBr.ObjectId, sprinklerHeadsForm.Spec);
                    var sprinklerRadius = replacedBr.GeometricExtents;

                    var scaledRadius = new Line(sprinklerRadius.MinPoint, sprinklerRadius.MaxPoint);
                    // The scale is the ratio of the diagonals, measured while the new reference is
                    // still at its default scale of 1. For example, an old diagonal of 6 over a
                    // new one of 2 gives a uniform scale of 3.
                    double replacingRadius = previousRadius.Length / scaledRadius.Length;
                    replacedBr.ScaleFactors = new Scale3d(replacingRadius);
                    replacedBr.Rotation = br.Rotation;
                    // Rotation and position are copied from the old reference before it is erased,
                    // so the replacement sits where the old one was.
                    replacedBr.Position = br.Position;
                    br.Erase();
                }
                // All replacements commit together; if any step throws, the transaction is
                // disposed without a commit and none of them remain.
                tr.Commit();
            }

            // The rotations use a separate transaction that opens after the replacements are
            // already committed.
            using (Transaction tr = database.TransactionManager.StartTransaction())
            {
                // Ask user to rotate sprinklers if not matching with previous one
                PromptKeywordOptions pko = new PromptKeywordOptions("\nRotate sprinkler?");
                pko.Keywords.Add("Left");
                pko.Keywords.Add("Right");
                pko.Keywords.Default = "Right";
                pko.AllowNone = true;
                // Each accepted keyword turns every new reference by 90 degrees, Left adding and
                // Right subtracting π/2 radians. Any status other than OK ends the loop.
                while (true)
                {
                    PromptResult pr = editor.GetKeywords(pko);
                    if (pr.Status != PromptStatus.OK)
                    {
                        break;
                    }

                    foreach (ObjectId id in insertedObjects)
                    {
                        BlockReference br = tr.GetObject(id, OpenMode.ForWrite) as BlockReference;
                        if (pr.StringResult == "Left")
                        {
                            br.Rotation = (br.Rotation) + (Math.PI / 2);
                        }
                        else
                        {
                            br.Rotation = (br.Rotation) - (Math.PI / 2);
                        }
                    }
                    // Queueing a graphics flush lets the user see each turn before the transaction
                    // is committed.
                    database.TransactionManager.QueueForGraphicsFlush();
                }
                // However the prompt loop ends, the rotations made so far are committed.
                tr.Commit();
            }
        }

        // Method to insert valves via form
        [CommandMethod("NID")]
        public void ValveBlocks()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.BRAVOTRALuid);
            }
            catch (System.Exception)
            {
                return;
            }
            // The document stays locked for the whole command. Unlike NIS, this command does not
            // unlock layers or assign attributes.
            Document doc = Application.DocumentManager.MdiActiveDocument;
            using DocumentLock documentLock = doc.LockDocument();

            // A null BlockToJig after the modal form closes ends the command.
            ValveForm valveForm = new ValveForm();
            valveForm.ShowDialog();

            BlockReference blockReference = valveForm.BlockToJig;
            if (blockReference == null)
            {
                return;
            }

            // The loop repeats until a drag returns Cancel; the flow is the same as in NIS.
            PromptStatus promptStatus = PromptStatus.Cancel;
            do
            {
                blockReference.Layer = "BRAVOTRALayout";

                JigBlockReference jigBlockReference = new JigBlockReference(blockReference);
                promptStatus = jigBlockReference.Move();

                switch (promptStatus)
                {
                    // if user has selected enter point then duplicate the same block
                    case PromptStatus.OK:
                        {
                            // Clone gives a copy that is not yet in the database and carries the
                            // placed reference's position, rotation and scale, so the next valve
                            // keeps the last orientation.
                            blockReference = blockReference.Clone() as BlockReference;
                        }
                        break;

                    // show form again if user has selected Enter or Right Click
                    case PromptStatus.None:
                        {
                            // Enter or right-click reopens a fresh form; cancelling it ends the
                            // command.
                            valveForm = new ValveForm();
                            valveForm.ShowDialog();
                            blockReference = valveForm.BlockToJig;
                            if (blockReference == null)
                            {
                                return;
                            }
                        }
                        break;

                }
            } while (promptStatus != PromptStatus.Cancel);  // break on escape
        }
    }
}
