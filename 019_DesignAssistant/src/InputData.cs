/*
 * Holds the drawing and sprinkler settings as static properties that any part of the program can
 * read or change. There is no instance state and no persistence here. Values last for the whole
 * process until overwritten, so what one command sets is what later code sees.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using Design_Assistant;
using PelnoFen.Enums;

namespace Design_Assistant 
{
    /// <summary>
    /// Static, so every caller shares the same single set of values.
    /// </summary>
    static class InputData
    {
        public static double CeilingHeight { get; set; }
        public static double SoffitHeight { get; set; }
        public static string DimStyle { get; set; }
        public static Unit Unit { get; set; }
        public static StandardName StandardName { get; set; }
        public static StandardEdition StandardEdition { get; set; }
        public static bool KeepDimensions { get; set; }
        public static bool MergeHatches { get; set; }
        public static SprinklerType SprinklerType { get; set; }
        public static SprinklerOrientation SprinklerOrientation { get; set; }
        public static double BlockScale { get; set; }
        public static string SidewallCoverage { get; set; }
        public static string SidewallSpacing { get; set; }
        public static string PendentCoverage { get; set; }
        public static string PendentSpacing { get; set; }
        public static double MaxShadow { get; set; }
        public static double DeflectorToCeiling { get; set; }
        public static LineWeight LineWeight { get; set; }
        public static bool UseLineWeight { get; set; }
        public static SprinklerBlock SidewallBlock { get; set; }
        public static SprinklerBlock PendentBlock { get; set; }
        public static bool KeepNSVObjectsHatch { get; set; }
        /// <summary>
        /// Attribute name/value maps for the sidewall and pendent sprinkler blocks.
        /// </summary>
        public static Dictionary<string, string> sidewallAttributes { get; set; }
        public static Dictionary<string, string> pendentAttributes { get; set; }

        /// <summary>
        /// Only code in this assembly can set it.
        /// </summary>
        public static bool HasShownOnWallError { get; internal set; }
        /// <summary>
        /// Set by InformationForm's "Don't Show Again" checkbox each time it is toggled.
        /// </summary>
        public static bool DontShowBasePendentRequirement { get; set; }
        public static double SprinklerMinDistToWall { get; set; }
    }
}
