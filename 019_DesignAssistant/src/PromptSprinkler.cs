/*
 * Declares a dialog-result interface and enums for mesh type, orientation and mesh component; none
 * of them has behaviour of its own.
 */
using System.Windows.Forms;

using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;


namespace Design_Assistant{

    #region Interface

    /// <summary>
    /// Implementers report an outcome through the settable OK flag and through the DialogResult
    /// that ShowDialog returns.
    /// </summary>
    public interface IResultForm{
        bool OK{ get; set; }
        DialogResult ShowDialog();
    }

    public enum MeshType{
        /// <summary>
        /// Being first, Undefined is the default value of an unassigned MeshType.
        /// </summary>
        Undefined,
        True,
        DependentTrue,
        False,
        CorneredWall,
        CorneredSoffit,
        BaseMesh,
        Isolate,
        OrthogonalNeighbourDependent,
    }

    public enum Orientaiton{
        Horizontal,
        NotOrthogonal,
        Vertical,
    }
}
namespace Design_Assistant.Enums{
    public enum MeshComponent{
        NA,
        Wall,
        Soffit,
        HasSideOnBoth,
    }
}

#endregion
