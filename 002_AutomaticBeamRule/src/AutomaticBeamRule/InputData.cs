/*
 * Holds the command settings as static properties shared across the program, so values persist
 * between command runs until reassigned.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen;
using AutomaticBeamRule.Models;
using System.Collections.Generic;

namespace AutomaticBeamRule
{
    public static class InputData
    {
        //General details
        public static string DimStyle { get; set; }
        public static Enums.Unit Unit { get; set; }
        public static Enums.StandardName StandardName { get; set; }
        public static Enums.StandardEdition StandardEdition { get; set; }
        public static bool KeepDimensions { get; set; }
        public static bool MergeHatches { get; set; }
        

        //sprinkler information
        public static Enums.SprinklerType SprinklerType { get; set; }
        public static Enums.SprinklerOrientation SprinklerOrientation { get; set; }
        public static double BlockScale { get; set; }
        public static string SidewallCoverage { get; set; }
        public static string SidewallSpacing { get; set; }
        /// <summary>
        /// Stored verbatim as the coverage xdata string on each placed sprinkler.
        /// </summary>
        public static string PendentCoverage { get; set; }
        public static string PendentSpacing { get; set; }
        /// <summary>
        /// Written as deftoceiling xdata for sprinklers that are not under a beam.
        /// UnderBeamDeflector is written instead for those under one.
        /// </summary>
        public static double DeflectorToCeiling { get; set; }
        public static double UnderBeamDeflector { get; set; }
        public static double MaxAsPerNFPA { get; set; }
        /// <summary>
        /// Starts empty rather than null. The commands unhighlight its beams and clear it when they
        /// finish.
        /// </summary>
        public static List<Polyline> InvalidBeams { get; set; } = new List<Polyline>();
        public static bool UseLineweight { get; set; }
        public static LineWeight LineWeight { get; set; }
        public static ObjectId PendentBlockRef { get; set; }
        /// <summary>
        /// Set only within this assembly. When it is null, no attributes are assigned to placed
        /// sprinklers.
        /// </summary>
        public static Dictionary<string, string> SprinklerAttributes { get; internal set; }
        public static SprinklerBlock PendentBlock { get; internal set; }
        public static double ColdSolderingDistance { get; set; }

    }
}
