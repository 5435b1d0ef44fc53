/*
 * Holds a layer's name, color index, line weight and transparency, and converts a transparency
 * percentage into an alpha byte where 255 is opaque.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace InsertBlocks
{
    public class Layer
    {
        public string name { get; private set; }
        public int colorIndex { get; private set; }
        public LineWeight lineWeight { get; private set; }
        public byte Transparency { get; private set; }
        public Layer(string name, int colorIndex = 300, LineWeight lineWeight = LineWeight.ByLineWeightDefault, byte? transparency = null)
        {
            if (transparency != null)
            {
                // A percentage becomes alpha as follows: 40 gives (100 - 40) * 255 / 100 = 153, 0
                // gives 255 and 100 gives 0.
                Transparency = (byte)((100 - transparency) * 255 / 100);
            }
            else
            {
                Transparency = 255;
            }
            this.name = name;
            this.lineWeight = lineWeight;
            // The value 300 means that no color was given, and colorIndex then stays at its
            // default of 0.
            if (colorIndex != 300)
            {
                this.colorIndex = colorIndex;
            }
        }
    }
}
