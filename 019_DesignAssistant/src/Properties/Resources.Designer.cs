namespace Design_Assistant.Properties
{
    /// <summary>
    /// The images the information forms show (Resources.resx): the small-room and base-pendent icons
    /// and the "More Info" button picture.
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager =>
            resourceMan ??= new global::System.Resources.ResourceManager("Design_Assistant.Properties.Resources", typeof(Resources).Assembly);

        internal static global::System.Drawing.Icon Small_Room => (global::System.Drawing.Icon)ResourceManager.GetObject("Small_Room");

        internal static global::System.Drawing.Icon Base_Pendent_Rquired_Icon => (global::System.Drawing.Icon)ResourceManager.GetObject("Base_Pendent_Rquired_Icon");

        internal static global::System.Drawing.Bitmap button => (global::System.Drawing.Bitmap)ResourceManager.GetObject("button");
    }
}
