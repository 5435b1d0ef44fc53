/*
 * Describes one soffit: its drawing geometry, dimensions, obstruction type, check status and
 * per-orientation minimum distances with messages. NFPA13D and NFPA13R read Depth, Width and Type
 * and, for Imperial units, rescale Depth to inches.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using StandardUtils;
using System;
using System.Collections.Generic;

namespace CeilingApps
{
    public class Soffit : IObstruction
    {
        /// <summary>
        /// Captures the database of whichever AutoCAD document is active when the Soffit is
        /// created.
        /// </summary>
        private Database _db = Application.DocumentManager.MdiActiveDocument.Database;
        private List<Line> _linesToCalculateDistanceFromSprinkler { get; set; } = new List<Line>();      

        public Soffit()
        {

        }

        public PelnoFen.Enums.ObstructionType Type { get; set; }
        public double AllowedBaseWidth { get; set; }
        public bool IsApplicable { get; set; }
        public bool Ok { get; set; }
        public string Status { get; set; }
        public DBPoint DistancePoint { get; set; }

        /// <summary>
        /// For Imperial units this is given in feet and multiplied by 12 in place by
        /// NFPA13D/NFPA13R, after which it holds inches.
        /// </summary>
        public double Depth { get; set; }
        public double Width { get; set; }
        public double Area { get; set; }
        public Region Region { get; set; }
        public Polyline Polyline { get; set; }
        public DBText Name { get; set; }
        public double MinimumAdjacentDistance { get; set; }
        public string ShortMessageForAdjacent { get; set; }
        public string CompleteMessageForAdjacent { get; set; }
        public double MinimumFrontDistance { get; set; }
        public string ShortMessageForFront { get; set; }
        public string CompleteMessageForFront { get; set; }
        public double MinimumPendentDistance { get; set; }
        public string ShortMessageForPendent { get; set; }
        public string CompleteMessageForPendent { get; set; }
    }
}
