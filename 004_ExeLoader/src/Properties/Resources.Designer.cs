namespace ExeLoader.Properties;

/// <summary>
/// The part's resources (Properties/Resources.resx): the pictures of the occupancy form's rows.
/// </summary>
internal static class Resources
{
    private static System.Resources.ResourceManager resourceMan;
    internal static System.Resources.ResourceManager ResourceManager =>
        resourceMan ??= new System.Resources.ResourceManager("ExeLoader.Properties.Resources", typeof(Resources).Assembly);
    internal static System.Drawing.Bitmap uprightSprinklerType => (System.Drawing.Bitmap)ResourceManager.GetObject("uprightSprinklerType");
    internal static System.Drawing.Bitmap sidewallSprinklerType => (System.Drawing.Bitmap)ResourceManager.GetObject("sidewallSprinklerType");
    internal static System.Drawing.Bitmap uprightCoverage => (System.Drawing.Bitmap)ResourceManager.GetObject("uprightCoverage");
    internal static System.Drawing.Bitmap sidewallCoverage => (System.Drawing.Bitmap)ResourceManager.GetObject("sidewallCoverage");
    internal static System.Drawing.Bitmap uprightSpacing => (System.Drawing.Bitmap)ResourceManager.GetObject("uprightSpacing");
    internal static System.Drawing.Bitmap sidewallSpacing => (System.Drawing.Bitmap)ResourceManager.GetObject("sidewallSpacing");
    internal static System.Drawing.Bitmap uprightTemprature => (System.Drawing.Bitmap)ResourceManager.GetObject("uprightTemprature");
    internal static System.Drawing.Bitmap sidewallTemprature => (System.Drawing.Bitmap)ResourceManager.GetObject("sidewallTemprature");
}
