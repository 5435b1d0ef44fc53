/*
 * Builds a room's soffit list by first wrapping any given soffit polylines, numbered from "1". It
 * can then let the user draw more soffits, continuing that numbering.
 * GetSoffitStructuresInsideRoom loops on a keyword prompt. Each create step runs SoffitDefiner on
 * a copy of the room outline, and a result is kept only if IsValidSoffit accepts it and the
 * factory returns a structure. Status holds the outcome of the last prompt, and a cancel discards
 * every soffit drawn in that session.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using GardaVik.WallSoffit;
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.ApplicationServices.Core;

namespace Design_Assistant
{
    public class BasicSoffitStructureCreator
    {
        /// <summary>
        /// Set by the field initializer when the instance is created, before the constructor body
        /// runs.
        /// </summary>
        private Document _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        private RoomWalls _roomWalls;
        /// <summary>
        /// Assigned only inside GetSoffitStructuresInsideRoom, so it is not set when AddNewSoffits
        /// is false.
        /// </summary>
        public PromptStatus Status;
        public List<SoffitStructure> Result { get; private set; } =
          new List<SoffitStructure>();

        public BasicSoffitStructureCreator(
            List<Polyline> soffitPolylines, RoomWalls roomWalls, bool AddNewSoffits = true)
        {
            _roomWalls = roomWalls;
            if (soffitPolylines != null)
            {
                for (int i = 0; i < soffitPolylines.Count; i++)
                {
                    // Names are 1-based positions as strings, e.g. three polylines become "1", "2"
                    // and "3".
                    Result.Add(SoffitStructureFactory.Create((i + 1).ToString(), soffitPolylines[i], roomWalls));
                }
            }

            if (AddNewSoffits)
            {
                if (soffitPolylines == null)
                {
                    Result.AddRange(GetSoffitStructuresInsideRoom(1));
                  
                }
                else 
                {
                    // Numbering continues after the given polylines, e.g. after three of them the
                    // first drawn soffit is named "4".
                    Result.AddRange(GetSoffitStructuresInsideRoom(soffitPolylines.Count + 1));
                }
            }
        }

        /// <summary>
        /// counter is the name for the next soffit. It is raised for every soffit that passes
        /// validation, even when the factory then returns null, so names can skip numbers.
        /// </summary>
        public List<SoffitStructure> GetSoffitStructuresInsideRoom(int counter)
        {
            List<SoffitStructure> soffitStructures = new List<SoffitStructure>();
            // options only sets the default keyword: while empty the default is "Done", and after
            // any create attempt it is non-empty, so the default stays "Create soffit polyline".
            string options = string.Empty;

            while (true)
            {
                var g = new PromptKeywordOptions("\nChoose an option for soffits:");
                g.Keywords.Add("Done");
                g.Keywords.Add("Create soffit polyline");
                g.Keywords.Default = string.IsNullOrEmpty(options) ? "Done" : "Create soffit polyline";
                g.AllowNone = false;
                PromptResult result = _doc.Editor.GetKeywords(g);
                Status = result.Status;
                // A cancel throws away everything built in this call and returns an empty list;
                // Status keeps Cancel so the caller can tell.
                if (result.Status == PromptStatus.Cancel)
                {
                    soffitStructures.Clear();
                    return new List<SoffitStructure>();
                }

                switch (result.StringResult)
                {
                    case "Done":
                        return soffitStructures;



                    case "Create":
                    case "Create soffit polyline":
                        options = "Create soffit Polyline";
                        // The definer gets a clone, so the room's own outline polyline is not
                        // changed by it.
                        var soffitPolyline = new SoffitDefiner(InputData.Unit, _roomWalls.Polyline.Clone() as Polyline).DefineAlignedSoffit();
                        if (IsValidSoffit(soffitPolyline))
                        {
                            options = "Done";
                        }
                        else
                        {
                            options = "Create soffit Polyline";
                            // This leaves only the switch, not the loop; the invalid polyline is
                            // dropped, counter is unchanged, and the prompt repeats.
                            break;
                        }
                        SoffitStructure s = SoffitStructureFactory.Create(counter.ToString(), soffitPolyline, _roomWalls);
                        counter++;

                        if (s != null)
                        {
                            soffitStructures.Add(s);
                        }
                        else
                        {
                            options = "Create soffit Polyline";
                        }
                        break;
                }
            }

        }
        /// <summary>
        /// A closed polyline passes without checking the walls. An open one must cross the room
        /// outline at exactly two points and start and end on it, e.g. a line across the room
        /// between two walls passes, but one that also crosses a third wall gives three points and
        /// fails.
        /// </summary>
        private bool IsValidSoffit(Polyline pl)
        {
            if (pl == null || pl.NumberOfVertices <= 1)
            {
                return false;
            }
            if (pl.Closed)
            {
                return true;
            }
            else
            {
                Point3dCollection pc1 = new Point3dCollection();
                // OnBothOperands counts only points lying on both actual curves, not on their
                // extensions.
                pl.IntersectWith(_roomWalls.Polyline, Intersect.OnBothOperands, pc1, IntPtr.Zero, IntPtr.Zero);
                if (pc1.Count != 2)
                {
                    return false;
                }
                else
                {
                    if (!Check.IsPointOnPolyline(_roomWalls.Polyline, pl.GetPoint3dAt(0)))
                    {
                        return false;
                    }
                    if (!Check.IsPointOnPolyline(_roomWalls.Polyline, pl.GetPoint3dAt(pl.NumberOfVertices - 1)))
                    {
                        return false;
                    }
                }
                return true;

            }
        }
    }
}
