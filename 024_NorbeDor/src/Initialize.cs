using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;
using PelnoFen.Enums;

namespace NorbeDor;

/// <summary>
/// The library's set-up of the active drawing for one app, called at the start of each of its commands: it
/// adds the layers that the app's commands draw on, make current, change or select from, and registers the
/// application names under which they write XData, and 019's temporary sprinkler blocks. What the drawing already
/// has is left as it is.
/// </summary>
public static class Initialize
{
    // What the shared libraries read. TalsaNix's wall and soffit jigs refuse to start without their layers.
    private static readonly string[] TalsaNix = [BRAVOTRALayers.BRAVOTRAWall.ToString(), BRAVOTRALayers.BRAVOTRASoffit.ToString()];
    // GardaVik's objects: drawn on Objects with NSV_XDATA_3 XData, found within the soffits, picked off the walls.
    private static readonly string[] GardaVikObjects = [NSVLayers.Objects.ToString(), .. TalsaNix];
    // GardaVik's walls (a rectangle goes on General), beams and columns (tagged BeamRuleApp), soffits ("Layout App").
    private static readonly string[] GardaVik = [.. GardaVikObjects, BRAVOTRALayers.General.ToString(), NSVLayers.Beam.ToString(), NSVLayers.Column.ToString()];
    private static readonly string[] GardaVikRegApps = [NSVRegAppNames.NSV_XDATA_3.ToString(), BRAVOTRARegAppNames.BeamRuleApp.ToString(), "Layout App"];

    // The pendent and the sidewall that 019's forms fall back to when the user has chosen no block, and that 002's, 019's
    // and 020's selections count as sprinklers: blank placeholders like the heads library's Pendent and Sidewall, with
    // the same attributes (020's sprinkler table reads them).
    private static readonly string[] TempSprinklers = ["NSVPENDENTTEMPSPRINKLER", "NSVSIDETEMPSPRINKLER"];

    /// <summary>For each app, the layers and the XData application names that its commands use and do not make.</summary>
    private static readonly Dictionary<AppsNames, (string[] Layers, string[] RegApps)> Apps = new()
    {
        // 004 NOR and 006 NGN show forms (NGN's notes go on the current layer), 020 NSLOM reads blocks, and
        // 015's layers are the user's and its XData is only read: nothing to prepare.
        [AppsNames.NOR] = ([], []),
        [AppsNames.NGN] = ([], []),
        [AppsNames.VELRIVIO] = ([], []),
        [AppsNames.PlanPrep] = ([], []),
        // 005 NLOM selects pipes on the wet and dry pipe layers.
        [AppsNames.GruddNivLibV2] = ([BRAVOTRALayers.WetPipe.ToString(), BRAVOTRALayers.DryPipe.ToString()], []),
        // 017 NSLG draws its pendent grids on Pendents.
        [AppsNames.Other] = ([BRAVOTRALayers.Pendents.ToString()], []),
        // 007 NIS, NRSB, NID place sprinklers and valves on BRAVOTRALayout.
        [AppsNames.BRAVOTRALuid] = ([BRAVOTRALayers.BRAVOTRALayout.ToString()], []),
        // 008 NIN places nodes on "NSVLayout" and hides the pretty pipes on "NSVPrettyPipe" while it runs. 014 NPS
        // sizes the pipes on the hydraulic layers; 022 NIC places connections on "NSVConnections" labelled on
        // SPMNoPlot3Dues, NASE draws pipe lines on PIPE, NPG draws pipe graphs on MULTILINE3D.
        [AppsNames.NSVTools_Commands] = (
            ["NSVLayout", "NSVPrettyPipe", NSVLayers.Hydraulic_Before.ToString(), NSVLayers.Hydraulic_After.ToString(), "NSVConnections",
             NSVLayers.SPMNoPlot3Dues.ToString(), NSVLayers.PIPE.ToString(), NSVLayers.MULTILINE3D.ToString()], []),
        // 009 NLD defines walls, soffits, beams, columns and objects through GardaVik and TalsaNix.
        [AppsNames.DefineLayout] = (GardaVik, GardaVikRegApps),
        // 002 NBC, BeamSpec, CheckNBC: sprinklers jigged on BRAVOTRALayout, beams drawn on BRAVOTRABeam and
        // found on Beam, columns, walls and obstructions, BeamRuleApp XData; objects through GardaVik.
        [AppsNames.Design_Assistant] = (
            [BRAVOTRALayers.BRAVOTRALayout.ToString(), BRAVOTRALayers.BRAVOTRABeam.ToString(), BRAVOTRALayers.Obstructions.ToString(),
             NSVLayers.Beam.ToString(), NSVLayers.Column.ToString(), .. GardaVikObjects],
            [BRAVOTRARegAppNames.BeamRuleApp.ToString(), NSVRegAppNames.NSV_XDATA_3.ToString()]),
        // 018 NTSC, NAC, ToggleACA: the room's walls drawn with TalsaNix, coverage results and texts with FindACA XData.
        [AppsNames.BRAVOTRACoverageVisualizer] = (
            [BRAVOTRALayers.BRAVOTRAWall.ToString(), BRAVOTRALayers.BRAVOTRALayout.ToString(), BRAVOTRALayers.BRAVOTRAResults.ToString()],
            ["FindACA"]),
        // 019 NSL, NPC, NSIT, CheckNSL, NSHR, NCP, DeleteNSVObjects: sprinklers jigged on BRAVOTRALayout with
        // "Layout App" XData, design, construction and debug drawings; rooms and objects through GardaVik.
        [AppsNames.NSV] = (
            [BRAVOTRALayers.BRAVOTRALayout.ToString(), NSVLayers.Design.ToString(), NSVLayers.Construction.ToString(), NSVLayers.Debug.ToString(), .. GardaVik],
            GardaVikRegApps),
    };

    /// <summary>
    /// Prepares the active drawing for the app. Throws when there is no drawing to prepare; callers then end
    /// the command.
    /// </summary>
    public static void INITIALIZE(AppsNames app)
    {
        Document doc = Application.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;
        if (!Apps.TryGetValue(app, out var names)) return;
        using (doc.LockDocument())
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            var layers = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
            foreach (string name in names.Layers.Distinct().Where(n => !layers.Has(n)))
            {
                layers.UpgradeOpen();
                var layer = new LayerTableRecord { Name = name };
                layers.Add(layer);
                tr.AddNewlyCreatedDBObject(layer, true);
            }
            var regApps = (RegAppTable)tr.GetObject(db.RegAppTableId, OpenMode.ForRead);
            foreach (string name in names.RegApps.Distinct().Where(n => !regApps.Has(n)))
            {
                regApps.UpgradeOpen();
                var regApp = new RegAppTableRecord { Name = name };
                regApps.Add(regApp);
                tr.AddNewlyCreatedDBObject(regApp, true);
            }
            var blocks = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
            foreach (string name in (app == AppsNames.NSV ? TempSprinklers : []).Where(n => !blocks.Has(n)))
            {
                blocks.UpgradeOpen();
                var block = new BlockTableRecord { Name = name };
                blocks.Add(block);
                tr.AddNewlyCreatedDBObject(block, true);
                Entity mark = name == TempSprinklers[0] ? new Circle(Point3d.Origin, Vector3d.ZAxis, 75) : new Arc(Point3d.Origin, 75, 0, Math.PI);
                var attributes = SprinklerData.GetSprinklerSpec().Keys.Select((tag, i) =>
                    new AttributeDefinition(new Point3d(0, -30 * (i + 1), 0), "", tag, tag, db.Textstyle) { Height = 25, Invisible = true });
                foreach (Entity entity in attributes.Prepend(mark))
                {
                    block.AppendEntity(entity);
                    tr.AddNewlyCreatedDBObject(entity, true);
                }
            }
            tr.Commit();
        }
    }
}
