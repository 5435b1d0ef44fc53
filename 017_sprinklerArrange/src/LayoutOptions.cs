namespace sprinklerArrange
{
    /// <summary>
    /// One candidate grid: counts, spacings and wall distances in drawing units (mm, or inches for
    /// imperial).
    /// </summary>
    public class LayoutOptions
    {
        public int sprNumInXAxis { get; set; }
        public int sprNumInYAxis { get; set; }
        public double sprDistInXAxis { get; set; }
        public double sprDistinYAxis { get; set; }
        public double DistFromWallInXdirection { get; set; }
        public double DistFromWallInYdirection { get; set; }
        public int TotalSprinklers { get; set; }
    }

    /// <summary>
    /// The limits a grid keeps: the largest cell area and the largest and smallest spacing, in
    /// drawing units.
    /// </summary>
    public class LayoutCriteria
    {
        public double Coverage { get; set; }
        public double MaxSpacing { get; set; }
        public double MinSpacing { get; set; }
    }
}
