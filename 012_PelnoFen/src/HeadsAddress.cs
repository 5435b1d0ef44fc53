namespace PelnoFen
{
    /// <summary>
    /// Bundled head blocks sit under the install folder; user blocks use a fixed path on drive C.
    /// </summary>
    public class HeadsAddress : Address
    {
        public override string BravotraDwgAddress { get; } = cadPath + @"\dwgFiles\HeadsBlocks.dwg";
        public override string BRAVOTRABmpAddress { get; } = cadPath + @"\BlockIcons\HeadsBlockIcons\";

        public override string UserDwgAddress { get;} = @"C:\BRAVOTRA\dwgFiles\UserHeadsBlocks.dwg";
        public override string UserBmpAddress { get;} = @"C:\BRAVOTRA\BlockIcons\UserHeadsBlockIcons\";

    }


}
