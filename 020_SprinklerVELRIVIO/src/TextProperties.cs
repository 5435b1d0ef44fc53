/*
 * Carries text settings: the chosen style, by name and ObjectId, plus layer and height, alongside
 * lists of available style and layer names.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

namespace SprinklerVELRIVIO
{
    public class TextProperties
    {
        public List<string> TextStyleNameList { get; set; }

        public List<string> LayerNameList { get; set; }

        public string TextStyle { get; set; }

        public ObjectId TextStyleId { get; set; }

        public string LayerName { get; set; }

        public double TextHeight { get; set; }
    }
}
