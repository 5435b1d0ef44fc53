/*
 * Selects sprinkler block references inside or crossing a wall polyline with a filtered
 * crossing-polygon selection, and keeps their ids in BlockRefIdCollection.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Linq;
using System.Runtime.Versioning;

namespace Design_Assistant
{
    public class BlocksToWatchout
    {
        /// <summary>
        /// A successful selection replaces this collection rather than adding to it.
        /// </summary>
        public ObjectIdCollection BlockRefIdCollection = new ObjectIdCollection();

        public BlocksToWatchout(Autodesk.AutoCAD.ApplicationServices.Document doc, Polyline wallPolyline)
        {
            Point3dCollection pointCollection = new Point3dCollection();
            // Only the vertices are used, so any arc segment becomes a straight polygon edge.
            for (int i = 0; i < wallPolyline.NumberOfVertices; i++) { pointCollection.Add(wallPolyline.GetPoint3dAt(i)); }

            List<string> blockNames = BlockDefs.GetNSVSprinklerBlocks();
            blockNames.AddRange(BlockDefs.GetUserSprinklerBlocks());
            blockNames.Add("NSVPENDENTTEMPSPRINKLER");
            blockNames.Add("NSVSIDETEMPSPRINKLER");

            // In a selection filter, a comma-separated name list matches a reference that has any
            // one of these names.
            string blockNamesJoined = String.Join(",", blockNames);
            // A reference must also carry extended data registered under "Layout App".
            TypedValue[] typedValues = { new TypedValue((int)DxfCode.BlockName, blockNamesJoined), new TypedValue((int)DxfCode.ExtendedDataRegAppName, "Layout App") };
            SelectionFilter filter = new SelectionFilter(typedValues);

            PromptSelectionResult prompt = doc.Editor.SelectCrossingPolygon(pointCollection, filter);

            // Any status other than OK, including nothing found, leaves the initial empty
            // collection.
            if (prompt.Status != PromptStatus.OK) { return; }

            BlockRefIdCollection = new ObjectIdCollection(prompt.Value.GetObjectIds());

        }

    }

}
