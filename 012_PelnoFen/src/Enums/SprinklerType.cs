namespace PelnoFen.Enums

{
    /// <summary>
    /// The default value is Extended; ESFR and CMSA exist only in pendent tables.
    /// </summary>
    public enum SprinklerType
    {
        Extended,
        Residential,
        Standard,
        ESFR,
        CMSA,

        // Kinds of their own, each a separate case where it is used.
        Custom, ORC, ECSR, Upright, Chandelier, OpenShower, OpenSprinkler, ELO, TY3226B, TY3226E,

        // Other spellings of the five kinds. Sidewall, Pendent and Horizontal are Extended
        // Coverage, Residential and Standard Spray named by their orientations; the EC_/Quartz_/SSU_ names give 019's spacing tables the same lists
        // that SprinklerData gives Extended, Residential, Standard, ESFR and CMSA; X5, CoveredArea,
        // Mandarin and Quantum are the five cases of 019's cold-soldering check (Mandarin and
        // Quantum both take 8 ft, so which of ESFR and CMSA each is does not change a result).
        ExtendedCoverage = Extended, Extended_Coverage = Extended, ExtendedCoveragePendent = Extended,
        Sidewall = Extended, EC_Quartz_Pendent = Extended,
        ResidentialSidewall = Residential, ResidentialUpright = Residential, Pendent = Residential,
        EC_Sidewall = Residential, EC_Pendent = Residential, CoveredArea = Residential,
        StandardSpray = Standard, Horizontal = Standard, Quartz_Sidewall = Standard,
        Quartz_Pendent = Standard, X5 = Standard,
        QuickResponseESFR = ESFR, EsferK700 = ESFR, SSU_Pendent = ESFR, Mandarin = ESFR,
        ControlMode = CMSA, SSU_Quartz_Pendent = CMSA, Quantum = CMSA
    }
}
