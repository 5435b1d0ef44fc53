/*
 * Turns polylines into beam models and stores each beam's width and depth, with its computed
 * results, as extended data under the BeamRuleApp application name. Polylines that are already in
 * the database are rebuilt from the width and depth stored on them. New polylines get a width
 * prompt, then are styled and appended to the current space. They then get a depth prompt and are
 * erased again if it yields no number. Each database step opens and commits its own transaction on
 * the active document.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using PelnoFen.Enums;
using NSVLibUtils;

namespace AutomaticBeamRule
{
    public static class BeamFactory
    {
        /// <summary>
        /// Only the first polyline decides the path: if its ObjectId is not null, all of them are
        /// treated as stored beams. Returns null when a prompt does not yield a number. A width
        /// argument skips the width prompt, while depth is prompted on every new-polyline path.
        /// </summary>
        public static List<Models.Beam>? CreateBeams(double? width = null, double? depth = null, params Polyline[] polylines)
        {
            if (polylines[0].ObjectId != ObjectId.Null) return SelectPreviousObjects(polylines);
            width ??= GetBeamProperties("Width");
            if (width is null) return null;
            // The polylines are already drawn at the chosen width while depth is asked, so a
            // failed depth prompt must erase them.
            AppendPolylines(width!.Value, polylines);
            depth = GetBeamProperties("Depth");
            if (depth is null)
            {
                RemovePolylines(polylines);
                return null;
            }
            return AssignBeamXdata(width!.Value, depth.Value, polylines);
        }

        /// <summary>
        /// Rebuilds each beam from its stored width and depth and rewrites its extended data. A
        /// failure on one polyline, such as missing data or an unparsable number, is reported in
        /// the editor. That polyline is highlighted and added to InputData.InvalidBeams, and the
        /// loop moves on to the next one.
        /// </summary>
        private static List<Models.Beam> SelectPreviousObjects(params Polyline[] polylines)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            List<Models.Beam> result = [];
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (Polyline p in polylines)
                {
                    try
                    {
                        tr.GetObject(p.ObjectId, OpenMode.ForRead);
                        double width = double.Parse(XDataUtil.ReadXData(tr, p.ObjectId, "BeamRuleApp", "width"));
                        double depth = double.Parse(XDataUtil.ReadXData(tr, p.ObjectId, "BeamRuleApp", "depth"));
                        // AssignBeamXdata starts its own transaction while this one is still open,
                        // so it runs nested inside it.
                        result.AddRange(AssignBeamXdata(width, depth, p));
                    }
                    catch (System.Exception)
                    {
                        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nHighlighted object is not a valid beam");
                        p.Highlight();
                        InputData.InvalidBeams.Add(p);
                    }
                }
                tr.Commit();
            }
            return result;
        }
        /// <summary>
        /// Builds one Beam per polyline and writes its type, A value, NFPA section, width and depth
        /// as string extended data. These are the width and depth values that SelectPreviousObjects
        /// parses back.
        /// </summary>
        private static List<Models.Beam> AssignBeamXdata(double width, double depth, params Polyline[] polylines)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            List<Models.Beam> result = [];
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (Polyline p in polylines)
                {
                    Models.Beam beam = new(width, depth, p);
                    Dictionary<string, string> xdata = new()
                    {
                        { "type", beam.Type.ToString() },
                        { "avalue", beam.NFPAResult.A.ToString()},
                        { "NFPA Reference", beam.NFPAResult.NFPA_Section},
                        { "width", width.ToString() },
                        { "depth", depth.ToString() }
                    };
                    // Opening the entity for write in this transaction lets SetXdata change it.
                    tr.GetObject(p.ObjectId, OpenMode.ForWrite);
                    XDataUtil.SetXdata(tr, p, "BeamRuleApp", xdata);
                    result.Add(beam);
                }
                tr.Commit();
            }
            return result;
        }
        /// <summary>
        /// Offers the last saved value as the default, with one decimal in mm and two in inches, so
        /// a saved 300 shows as 300.0 in mm. A reply that double.TryParse rejects yields null and
        /// leaves the setting unchanged. An accepted reply becomes the new default, and depth is
        /// kept in the BeamHeight setting.
        /// </summary>
        private static double? GetBeamProperties(string propertyName)
        {
            Editor edt = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptStringOptions pStrO = new("");
            double d;
            string x = string.Empty;

            switch (propertyName)
            {
                case "Width":
                    d = Properties.Settings.Default.BeamWidth;
                    switch (InputData.Unit)
                    {
                        case Unit.mm:
                            x = "(mm)";
                            pStrO.DefaultValue = d.ToString("0.0");
                            break;
                        case Unit.inch:
                            x = "(in.)";
                            pStrO.DefaultValue = d.ToString("0.00");
                            break;
                    }
                    break;
                case "Depth":
                    d = Properties.Settings.Default.BeamHeight;
                    switch (InputData.Unit)
                    {
                        case Unit.mm:
                            x = "(mm)";
                            pStrO.DefaultValue = d.ToString("0.0");
                            break;
                        case Unit.inch:
                            x = "(in.)";
                            pStrO.DefaultValue = d.ToString("0.00");
                            break;
                    }
                    break;
                // Only the strings Width and Depth reach the prompt.
                default:
                    throw new System.Exception("accepted propterties are either Height or Width");
            }
            pStrO.Message = "\nBeam " + propertyName + " " + x;
            PromptResult pStrR = edt.GetString(pStrO);
            if (!double.TryParse(pStrR.StringResult, out double result))
            {
                return null;
            }
            if (propertyName == "Width")
                Properties.Settings.Default.BeamWidth = result;
            else
                Properties.Settings.Default.BeamHeight = result;
            Properties.Settings.Default.Save();
            return result;
        }
        /// <summary>
        /// Expects polylines not yet in a database. Each goes on the Beam layer with color index
        /// 256, transparency 70 and the beam width as its constant width.
        /// </summary>
        private static void AppendPolylines(double width, params Polyline[] polylines)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord currentSpace = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                foreach (Polyline p in polylines)
                {
                    p.Layer = NSVLayers.Beam.ToString();
                    p.ColorIndex = 256;
                    p.Transparency = new Autodesk.AutoCAD.Colors.Transparency(70);
                    p.ConstantWidth = width;
                    currentSpace.AppendEntity(p);
                    tr.AddNewlyCreatedDBObject(p, true);
                }
                tr.Commit();
            }
            // Queues a graphics flush so the appended polylines show before the next prompt.
            db.TransactionManager.QueueForGraphicsFlush();
        }
        /// <summary>
        /// Undoes AppendPolylines by erasing the same polylines.
        /// </summary>
        private static void RemovePolylines(params Polyline[] polylines)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (Polyline p in polylines)
                {
                    tr.GetObject(p.ObjectId, OpenMode.ForWrite);
                    p.Erase();
                }
                tr.Commit();
            }
            db.TransactionManager.QueueForGraphicsFlush();
        }
    }
}
