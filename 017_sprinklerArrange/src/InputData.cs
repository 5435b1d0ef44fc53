using System.Collections.Generic;

namespace sprinkler_layout_guide
{
    /// <summary>
    /// The attribute values (tag to text) that every sprinkler of a drawn grid gets.
    /// </summary>
    public static class InputData
    {
        public static Dictionary<string, string> SrpinklerAttribute { get; set; } = new Dictionary<string, string>();
    }
}
