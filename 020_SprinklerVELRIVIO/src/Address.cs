/*
 * Builds fixed file paths under the current user's profile for two kinds of block library, heads
 * and valves. Each subclass supplies a bundled drawing, its icon folder, and a user drawing and
 * icon folder under NSVDir. The base returns empty strings, so a non-empty path tells a concrete
 * kind apart.
 */
using System;

namespace SprinklerVELRIVIO
{
    public abstract class  Address

 {
        /// <summary>
        /// Static initializers run in textual order, so this must stay above NSVDir; below it,
        /// NSVDir would be built without the profile prefix.
        /// </summary>
        protected static readonly string user = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile);
        public virtual string NsvDwgAddress { get; } = "";
        public virtual string NSVBmpAddress { get; } = "";
        public virtual string UserDwgAddress { get; } = "";
        public virtual string UserBmpAddress { get; } = "";
        public static readonly string NSVDir = user + "\\AppData\\Roaming\\Autodesk\\NSV\\";
    }
    public class HeadsAddress : Address
    {
        public override string NsvDwgAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\ApplicationPlugins\\NSV.bundle\\contents\\dwgFiles\\HeadsBlocks.dwg";
        /// <summary>
        /// Icon folder paths end with a backslash so a file name can be appended directly.
        /// </summary>
        public override string NSVBmpAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\ApplicationPlugins\\NSV.bundle\\contents\\BlockIcons\\HeadsBlockIcons\\";
        public override string UserDwgAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\NSV\\UserHeadsBlocks.dwg";
        public override string UserBmpAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\NSV\\UserHeadsBlockIcons\\";
    }
    public class ValvesAddress : Address
    {
        public override string NsvDwgAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\ApplicationPlugins\\NSV.bundle\\contents\\dwgFiles\\ValveBlocks.dwg";
        public override string NSVBmpAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\ApplicationPlugins\\NSV.bundle\\contents\\BlockIcons\\ValveBlockIcons\\";
        public override string UserDwgAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\NSV\\UserValveBlocks.dwg";
        public override string UserBmpAddress { get; } = user + "\\AppData\\Roaming\\Autodesk\\NSV\\UserValveBlockIcons\\";
    }
}
