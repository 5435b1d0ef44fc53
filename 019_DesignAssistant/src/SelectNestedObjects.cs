/*
 * Prompts once, when an instance is constructed, for a nested entity inside a block. It records
 * the prompt status, the transform the prompt reports and the ids of the containing block
 * references in reversed order.
 */
using System.Collections.Generic;
using System.Linq;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;

namespace Design_Assistant
{
    public class SelectNestedObjects
    {
        public List<ObjectId> ContainersObjectIds = new List<ObjectId>();
        public Matrix3d Transform;

        public PromptStatus PromptStatus;

        public SelectNestedObjects()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            ContainersObjectIds = SelectObjects(ed);
        }

        private List<ObjectId> SelectObjects(Editor ed)
        {
            PromptNestedEntityOptions p_opt = new PromptNestedEntityOptions("\nSelect column block:");
            PromptNestedEntityResult per = ed.GetNestedEntity(p_opt);
            List<ObjectId> containerIds = new List<ObjectId>();

            // The status is stored before the switch so callers can check it. ContainersObjectIds
            // is null after Cancel or None.
            PromptStatus = per.Status;

            switch (per.Status)
            {
                case PromptStatus.Cancel:
                    return null;
                case PromptStatus.None:
                    return null;
                case PromptStatus.OK:
                    {
                        // Transform is set only on OK.
                        Transform = per.Transform;
                        containerIds = per.GetContainers().ToList();
                        break;
                    }
            }
            // Any status other than Cancel, None or OK falls through and returns an empty list.
            // Reversing flips the order that GetContainers returns.
            containerIds.Reverse();
            return containerIds;
        }
    }
}
