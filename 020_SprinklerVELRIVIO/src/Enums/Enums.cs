namespace SprinklerVELRIVIO.Enums
{
    /// <summary>
    /// NFPA Edition 
    /// </summary>
    public enum Edition
    {
        /// <summary>
        /// NFPA 2013 Edition
        /// </summary>
        Year2013,
        /// <summary>
        /// NFPA 2016 Edition
        /// </summary>
        Year2016
    }
    /// <summary>
    ///  Sprinkler Response
    /// </summary>
    public enum SprinklerResponse
    {
        Standard,
        Quick,
        Fast
    }

    /// <summary>
    /// Sprinkler K Factor
    /// </summary>

    public enum SprinklerKFactor
    {
        /// <summary>
        /// Members are not in numeric order, so sort by the value rather than by the enum.
        /// Underscore marks the decimal point: K5_6 is 5.6.
        /// </summary>
        K5_6, 
        K14,  
        K8,
        K11_2, 
        K16_8,
        K25_2,
        K2_8,
        K3,
        K3_8,
        K4,
        K4_1,
        K4_2,
        K4_3,
        K4_4, 
        K4_9,
        K5_2,
        K5_8
    }

    /// <summary>
    /// Sprinkler Thread size
    /// </summary>
    public enum Size
    {
        /// <summary>
        /// Here the underscore marks a fraction, not a decimal: S3_4 is 3/4.
        /// </summary>
        S1_2,
        S3_4,
        S1
    }

    public enum SprinklerEnums
    {
        White,
        Brass,
        Chrome
    }

    /// <summary>
    /// Sprinkler Make
    /// </summary>
    public enum SprinklerMake
    {
        TYCO,
        RELIABLE,
        VIKING,
        VICTAULIC
    }

    public enum CategoryNumber
    {
        None,
        /// <summary>
        /// None is 0 and One is set to 1, so each value equals its category number. Seven is 7.
        /// </summary>
        One = 1,
        Two,
        Three,
        Four,
        Five,
        Six, 
        Seven

    }

    public enum ExportType
    {
        InCAD,

        Form,
        Both,
        /// <summary>
        /// None is last here with value 3, unlike CategoryNumber where None is 0.
        /// </summary>
        None
    }


}
