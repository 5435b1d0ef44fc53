namespace PelnoFen
{
    /// <summary>
    /// Same layout as heads: bundled files under the install folder, user files in the UserFolder
    /// setting.
    /// </summary>
    public class ValvesAddress : Address
    {
        public override string BravotraDwgAddress { get; } = cadPath + @"\dwgFiles\ValveBlocks.dwg";
        public override string BRAVOTRABmpAddress { get; } = cadPath + @"\BlockIcons\ValveBlockIcons\";
        public override string UserDwgAddress { get; } = Properties.Settings.Default.UserFolder + @"dwgFiles\UserValveBlocks.dwg";
        public override string UserBmpAddress { get; } = Properties.Settings.Default.UserFolder + @"BlockIcons\UserValveBlockIcons\";
    }
}
