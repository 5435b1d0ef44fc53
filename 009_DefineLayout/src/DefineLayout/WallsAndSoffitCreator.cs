using Autodesk.AutoCAD.EditorInput;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace DefineLayout
{
    /// <summary>
    /// The walls step of the layout command: one room's walls, drawn through RoomWalls.
    /// </summary>
    public static class WallsAndSoffitCreator
    {
        /// <summary>
        /// Returns the room when its walls were drawn (status OK). Otherwise returns null with the
        /// status that tells the command loop what to do: Modeless when the user asked for the form,
        /// Error when the outline gives no region, Cancel when the prompt was cancelled or the
        /// wall could not be drawn.
        /// </summary>
        public static RoomWalls Create(out PromptStatus status)
        {
            try
            {
                RoomWalls roomWalls = new RoomWalls();
                status = roomWalls.Status;
                return status == PromptStatus.OK ? roomWalls : null;
            }
            catch (System.Exception e)
            {
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n" + e.Message);
                status = PromptStatus.Cancel;
                return null;
            }
        }
    }
}
