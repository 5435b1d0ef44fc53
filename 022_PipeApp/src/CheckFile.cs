/*
 * Makes sure the user's drawing file exists: it creates the folder of UserDwgAddress when missing
 * and, if no file is at that path, saves a new empty database there in the AC1032 format.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using PelnoFen;
using System.IO;

namespace PipeApp
{
    public class CheckFile
    {
        public static void checkDWG(Address address)
        {
            try
            {
                string filepath1 = address.UserDwgAddress;
                string filepath2 = address.UserBmpAddress;
                string dirName = Path.GetDirectoryName(filepath1);
                string btpName = Path.GetDirectoryName(filepath2);

                if (!Directory.Exists(dirName))
                {
                    Directory.CreateDirectory(dirName);
                }

                if (!File.Exists(filepath1))
                {
                    // The two true arguments build the default drawing contents and leave the
                    // database unattached to any open document.
                    using (Database db = new Database(true, true))
                    {
                        db.SaveAs(filepath1, DwgVersion.AC1032);
                    }
                }

            }
            catch
            {
            }
        }
    }
}
