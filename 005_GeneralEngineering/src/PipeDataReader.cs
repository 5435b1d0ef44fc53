using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using PelnoFen.Enums;

namespace GeneralEngineering
{
    /// <summary>
    /// Reads the pipe data that a pipe line keeps in its PIPE XData, as the pipe drawer writes it ("material",
    /// "dia", "cFactor"). A value the line lacks reads "Not Set".
    /// </summary>
    public class PipeDataReader
    {
        private readonly Transaction tr;

        public PipeDataReader(Transaction tr)
        {
            this.tr = tr;
        }

        public string Material { get; private set; }
        public string Diameter { get; private set; }
        public string CFactor { get; private set; }

        public void Read(Line pipe)
        {
            string app = NSVRegAppNames.PIPE.ToString();
            Material = XDataUtil.ReadXData(tr, pipe.ObjectId, app, "material");
            Diameter = XDataUtil.ReadXData(tr, pipe.ObjectId, app, "dia");
            CFactor = XDataUtil.ReadXData(tr, pipe.ObjectId, app, "cFactor");
        }

        /// <summary>
        /// Forgets the values read, ready for the next line.
        /// </summary>
        public void Close()
        {
            Material = Diameter = CFactor = null;
        }
    }
}
