namespace PelnoFen
{
    /// <summary>
    /// Same layout as heads: bundled files under the install folder, user files at a fixed drive C
    /// path.
    /// </summary>
    public class ValvesAddress : Address
    {
        public override string BravotraDwgAddress { get; } = cadPath + @"\dwgFiles\ValveBlocks.dwg";
        public override string BRAVOTRABmpAddress { get; } = cadPath + @"\BlockIcons\ValveBlockIcons\";
        public override string UserDwgAddress { get; } = @"C:\BRAVOTRA\dwgFiles\UserValveBlocks.dwg";
        public override string UserBmpAddress { get; } = @"C:\BRAVOTRA\BlockIcons\UserValveBlockIcons\";
    }
}
