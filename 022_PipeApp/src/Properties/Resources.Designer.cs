using System.Drawing;
using System.Resources;

namespace PipeApp.Properties
{
    /// <summary>
    /// The images of Resources.resx: the label placements that RiserSetupForm shows for each rotation angle
    /// (blank placeholders: the art is not in the repository).
    /// </summary>
    internal static class Resources
    {
        internal static ResourceManager ResourceManager { get; } = new("PipeApp.Properties.Resources", typeof(Resources).Assembly);

        private static Bitmap Image(string name) => (Bitmap)ResourceManager.GetObject(name);

        internal static Bitmap _0 => Image(nameof(_0));
        internal static Bitmap _45 => Image(nameof(_45));
        internal static Bitmap _90 => Image(nameof(_90));
        internal static Bitmap _135 => Image(nameof(_135));
        internal static Bitmap _180 => Image(nameof(_180));
        internal static Bitmap _225 => Image(nameof(_225));
        internal static Bitmap _270 => Image(nameof(_270));
        internal static Bitmap _315 => Image(nameof(_315));
    }
}
