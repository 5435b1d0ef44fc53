/*
 * Labels ceiling hatches with their heights. The user selects hatches, and the height for each
 * hatch's pattern is looked up in HatchDict or asked for at the command line when it is missing. A
 * new reference to the code block is placed at the centre of the hatch's extents on the chosen
 * text layer, and every attribute is set to that height. HatchDict is the caller's own instance,
 * so answers given here stay in it for later runs.
 */
using System.Collections.Specialized;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using GeneralEngineering;
using PelnoFen.Enums;

namespace PlanPrep
{
    /// <summary>
    /// Puts a code block in the middle of each selected hatch, on the text layer, its CODE the ceiling
    /// height of the hatch's pattern. A pattern without a height is asked for (in mm, or in for an
    /// imperial drawing) and added to HatchDict; an empty answer leaves that hatch without a code.
    /// </summary>
    public class InsertCodeCeiling
    {
        public StringDictionary HatchDict;

        public InsertCodeCeiling(Document doc, StringDictionary hatchDict, TextProperties textProperties, ObjectId blkDefId, Unit unit)
        {
            HatchDict = hatchDict;
            Editor ed = doc.Editor;
            PromptSelectionOptions options = new PromptSelectionOptions();
            options.MessageForAdding = "\nSelect ceiling hatches: ";
            // The selection filter admits only hatches, which the cast below relies on.
            PromptSelectionResult result = ed.GetSelection(options, new SelectionFilter(new[] { new TypedValue((int)DxfCode.Start, "HATCH") }));
            if (result.Status != PromptStatus.OK)
            {
                return;
            }

            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
                BlockTableRecord codeBlock = (BlockTableRecord)tr.GetObject(blkDefId, OpenMode.ForRead);
                foreach (ObjectId id in result.Value.GetObjectIds())
                {
                    Hatch hatch = (Hatch)tr.GetObject(id, OpenMode.ForRead);
                    string pattern = hatch.PatternName;
                    if (!HatchDict.ContainsKey(pattern))
                    {
                        PromptStringOptions ask = new PromptStringOptions("\nCeiling height of the " + pattern + " hatches (" + (unit == Unit.Imperial ? "in" : "mm") + "): ");
                        PromptResult answer = ed.GetString(ask);
                        // A cancel or a blank answer skips only this hatch; no entry is added, so
                        // the next hatch with the same pattern asks again.
                        if (answer.Status != PromptStatus.OK || answer.StringResult.Trim() == "")
                        {
                            continue;
                        }
                        HatchDict[pattern] = answer.StringResult.Trim();
                    }

                    // The insertion point is the centre of the extents box: a box from (0,0,0) to
                    // (4000,3000,0) gives (2000,1500,0).
                    Extents3d box = hatch.GeometricExtents;
                    BlockReference code = new BlockReference(box.MinPoint + (box.MaxPoint - box.MinPoint) / 2, blkDefId);
                    code.Layer = textProperties.LayerName;
                    space.AppendEntity(code);
                    tr.AddNewlyCreatedDBObject(code, true);
                    // Attribute references are not created with the block reference, so one is
                    // made for each attribute definition, and all are set to the same height.
                    foreach (ObjectId defId in codeBlock)
                    {
                        if (tr.GetObject(defId, OpenMode.ForRead) is AttributeDefinition definition)
                        {
                            AttributeReference attribute = new AttributeReference();
                            attribute.SetAttributeFromBlock(definition, code.BlockTransform);
                            attribute.TextString = HatchDict[pattern];
                            attribute.Layer = textProperties.LayerName;
                            code.AttributeCollection.AppendAttribute(attribute);
                            tr.AddNewlyCreatedDBObject(attribute, true);
                        }
                    }
                }
                // All codes are committed together. If an exception ends the loop, no codes are
                // kept, but heights already added to HatchDict remain.
                tr.Commit();
            }
        }
    }
}
