/*
 * Applies one exception rule to a list of classified cells: a CorneredWall cell that has a
 * CorneredSoffit among its corner neighbours becomes Isolate.
 */
using Design_Assistant.Enums;
using System.Collections.Generic;

namespace Design_Assistant
{
    public class MeshExceptionRuleHandler : IMeshFilter
    {
        public List<Mesh> TotalMesh { get; private set; }

        public MeshExceptionRuleHandler(List<Mesh> mesh)
        {
            TotalMesh = mesh;
        }

        /// <summary>
        /// Types are changed in place, and the list passed in is returned.
        /// </summary>
        public List<Mesh> FilterMesh()
        {
            foreach (var mesh in TotalMesh)
            {
                if (mesh.Type == MeshType.CorneredWall && HasCSNeighbour(mesh))
                {
                    mesh.Type = MeshType.Isolate;
                }
            }
            return TotalMesh;
        }

        private bool HasCSNeighbour(Mesh mesh)
        {
            foreach (var item in mesh.CornerNeighbors)
            {
                if (item.Type == MeshType.CorneredSoffit)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
