/*
 * Adds TrueName to block references, giving the name of the definition a reference was made from.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.CodeDom;
using System.Linq.Expressions;
using static NSVLibUtils.AttributeUtils;

namespace GeneralEngineering
{
    public static class Extensions

    {
        public static string TrueName(this BlockReference blkRef)

        {

            string realName = string.Empty;

            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                // A dynamic block reference can point to an anonymous definition, so its name is
                // read from the dynamic block record it was created from. Other references use
                // their own name.
                realName = blkRef.IsDynamicBlock ? ((BlockTableRecord)blkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)).Name : blkRef.Name;
                tr.Commit();
            }

            return realName;

        }
    }
}
