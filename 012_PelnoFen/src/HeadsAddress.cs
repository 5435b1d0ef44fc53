namespace PelnoFen
{
    /// <summary>
    /// Bundled head blocks sit under the install folder; user blocks in the UserFolder setting (C:\BRAVOTRA\).
    /// </summary>
    public class HeadsAddress : Address
    {
        public override string BravotraDwgAddress { get; } = cadPath + @"\dwgFiles\HeadsBlocks.dwg";
        public override string BRAVOTRABmpAddress { get; } = cadPath + @"\BlockIcons\HeadsBlockIcons\";

        public override string UserDwgAddress { get;} = Properties.Settings.Default.UserFolder + @"dwgFiles\UserHeadsBlocks.dwg";
        public override string UserBmpAddress { get;} = Properties.Settings.Default.UserFolder + @"BlockIcons\UserHeadsBlockIcons\";

    }


}
