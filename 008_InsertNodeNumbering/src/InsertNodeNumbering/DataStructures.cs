using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace InsertNodeNumbering
{
    public class NodeProperties
    {
        public string NodeName { get; set; }
        public string NodeType { get; set; }
        public double NodeRotation { get; set; }
        public double NodeScale { get; set; }
        /// <summary>
        /// Attribute count of the node block; AttNumber is set elsewhere, so its exact meaning is
        /// not fixed here.
        /// </summary>
        public int AttNumber { get; set; }
        public Point3d NodePosition { get; set; }

        //for single diameters, there is only one item in the list
        //for double diameter, the list will be 2
        public List<string> NodeValue = new List<string>();
    }

    public class ExcelRows
    {
        public string Column1 { get; set; }
        public string Column2 { get; set; }
        public string Column3 { get; set; }
        /// <summary>
        /// Row position of this entry in the Excel sheet.
        /// </summary>
        public int rowIndex { get; set; }
    }


    //ENUM
    public enum NodeType
    {
        Single,
        Double
    }
}
