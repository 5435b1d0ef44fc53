using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using Color = Autodesk.AutoCAD.Colors.Color;

namespace PlanPrep
{
    /// <summary>
    /// Gives every entity of the current space, and of the blocks it references, that is not on an off or
    /// frozen layer the first colour (and layer); hatches take the second. Each entity first keeps its
    /// colour index and layer in the "BRAVOTRARetrieveEntity" XData (prevColor, prevLayer), once, so that
    /// NRB can bring them back.
    /// </summary>
    public class ChangeEntityColorOrLayer
    {
        private const string AppName = "BRAVOTRARetrieveEntity";
        private readonly HashSet<string> _offLayers;
        private readonly HashSet<string> _frozenLayers;
        private readonly (Color first, Color second) _colors;
        private readonly (string first, string second)? _layers;
        private readonly HashSet<ObjectId> _doneBlocks = new HashSet<ObjectId>();

        public ChangeEntityColorOrLayer(HashSet<string> offLayers, HashSet<string> frozenLayers, (Color first, Color second) colors)
            : this(offLayers, frozenLayers, colors, null)
        {
        }

        public ChangeEntityColorOrLayer(HashSet<string> offLayers, HashSet<string> frozenLayers, (Color first, Color second) colors, (string first, string second)? layers)
        {
            _offLayers = offLayers;
            _frozenLayers = frozenLayers;
            _colors = colors;
            _layers = layers;
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                Change(tr, (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead));
                tr.Commit();
            }
        }

        private void Change(Transaction tr, BlockTableRecord owner)
        {
            foreach (ObjectId id in owner)
            {
                if (!(tr.GetObject(id, OpenMode.ForRead) is Entity ent) || _offLayers.Contains(ent.Layer) || _frozenLayers.Contains(ent.Layer))
                {
                    continue;
                }
                bool hatch = ent is Hatch;
                Change(tr, ent, hatch);
                if (ent is BlockReference blockReference)
                {
                    foreach (ObjectId attId in blockReference.AttributeCollection)
                    {
                        Change(tr, (Entity)tr.GetObject(attId, OpenMode.ForRead), false);
                    }
                    // A definition is changed once, however many references it has.
                    if (_doneBlocks.Add(blockReference.BlockTableRecord))
                    {
                        Change(tr, (BlockTableRecord)tr.GetObject(blockReference.BlockTableRecord, OpenMode.ForRead));
                    }
                }
            }
        }

        private void Change(Transaction tr, Entity ent, bool hatch)
        {
            ent.UpgradeOpen();
            if (XDataUtil.ReadXData(tr, ent.ObjectId, AppName, "prevColor") == "Not Set")
            {
                XDataUtil.SetXdata(tr, ent, AppName, new Dictionary<string, string> { { "prevColor", ent.ColorIndex.ToString() }, { "prevLayer", ent.Layer } });
            }
            ent.Color = hatch ? _colors.second : _colors.first;
            if (_layers is (string first, string second))
            {
                ent.Layer = hatch ? second : first;
            }
        }
    }
}
