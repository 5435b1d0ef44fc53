/*
 * Holds text settings: the available style and layer names plus the chosen style, its id, layer
 * and text height.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace GeneralEngineering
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
