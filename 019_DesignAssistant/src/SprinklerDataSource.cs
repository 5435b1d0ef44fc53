/*
 * Fixed option tables for sprinkler layout choices, keyed by SprinklerType and Unit, each call
 * returning a new list of display strings. Spacing lists come first; for some types the coverage
 * lookup then needs one of those exact spacing strings, compared by plain string equality. Types
 * without a table throw Exception, and a unit other than Imperial or Metric throws
 * NotImplementedException. The sidewall methods take (unit, type) and the pendent methods take
 * (type, unit).
 */
using System;
using System.Collections.Generic;
using PelnoFen.Enums;

namespace Design_Assistant
{
    public static class SprinklerDataSource
    {
        /// <summary>
        /// The Imperial and Metric lists for each type have the same number of entries in the same
        /// order: five for Sidewall, seven for EC_Sidewall and three for Quartz_Sidewall.
        /// </summary>
        public static List<string> GetSidewallSpacing(Unit unit, SprinklerType splrType)
        {
            switch (splrType)
            {
                case SprinklerType.Sidewall:
                    {
                        // The second `if` carries the else, so a unit that is neither Imperial nor
                        // Metric falls through both checks to the NotImplementedException.
                        if (unit == Unit.Imperial) return new List<string>() { "16 x 16", "16 x 18", "16 x 20", "16 x 22", "16 x 24" };
                        if (unit == Unit.Metric) return new List<string>() { "4.9 x 4.9", "4.9 x 5.5", "4.9 x 6.1", "4.9 x 6.7", "4.9 x 7.3" };
                        else throw new NotImplementedException("Unit not supported yet!");
                    }

                case SprinklerType.EC_Sidewall:
                    {
                        if (unit == Unit.Imperial) return new List<string>() { "12 x 12", "14 x 14", "16 x 16", "16 x 18", "16 x 20", "18 x 18", "18 x 20" };
                        if (unit == Unit.Metric) return new List<string>() { "3.6 x 3.6", "4.3 x 4.3", "4.9 x 4.9", "4.9 x 5.5", "4.9 x 6.1", "5.5 x 5.5", "5.5 x 6.1" };
                        else throw new NotImplementedException("unit not supported yet!");
                    }

                case SprinklerType.Quartz_Sidewall:
                    {

                        if (unit == Unit.Imperial) return new List<string> { "10 x 10", "14 x 12", "14 x 14" };
                        if (unit == Unit.Metric) return new List<string> { "3 x 3", "4.3 x 3.7", "4.3 x 4.3" };
                        else throw new NotImplementedException("Unit not supported yet!");
                    }
                // SSU_Quartz_Pendent and every type without a case, including all pendent types,
                // end in a plain Exception.
                case SprinklerType.SSU_Quartz_Pendent:
                default:
                    throw new Exception($"{splrType} is not supported for sidewall!");
            }
        }



        /// <summary>
        /// Only Quartz_Sidewall has coverage options. Its spacing must be an exact string from
        /// GetSidewallSpacing for the same unit: Imperial "10 x 10" gives "80" and "100", while
        /// Metric "10 x 10", the default null or any other string throws Exception.
        /// </summary>
        public static List<string> GetSidewallCoverage(Unit unit, SprinklerType splrType, string sidewallSpacing = null)
        {
            switch (splrType)
            {
                case SprinklerType.Quartz_Sidewall:
                    {
                        if (unit == Unit.Imperial)
                            return sidewallSpacing == "10 x 10" ? new List<string> { "80", "100" } :
                                   sidewallSpacing == "14 x 12" ? new List<string> { "120" } :
                                   sidewallSpacing == "14 x 14" ? new List<string> { "196" } :
                                   throw new Exception($"coverage not found for {splrType} and spacing {sidewallSpacing}");
                        else if (unit == Unit.Metric)
                            return sidewallSpacing == "3 x 3" ? new List<string> { "7.4", "9.3" } :
                                   sidewallSpacing == "4.3 x 3.7" ? new List<string> { "11.1" } :
                                   sidewallSpacing == "4.3 x 4.3" ? new List<string> { "18.2" } :
                                   throw new Exception($"coverage not found for {splrType} and spacing {sidewallSpacing}");
                        
                        else throw new NotImplementedException("unit not supported yet!");
                    }
                // Sidewall and EC_Sidewall have spacing lists above, but asking for their coverage
                // always throws.
                case SprinklerType.Sidewall:
                case SprinklerType.EC_Sidewall:
                    {
                        throw new Exception($"{splrType} does not have a coverage list!");
                    }
                case SprinklerType.SSU_Quartz_Pendent:
                default:
                    throw new Exception($"{splrType} is not supported as sidewall!");

            }
        }

        /// <summary>
        /// Lists run from the largest spacing down. EC types give square "a x b" pairs, while the
        /// Quartz and SSU pendents give single values.
        /// </summary>
        public static List<string> GetPendentSpacing(SprinklerType type, Unit unit)
        {
            switch (type)
            {
                case SprinklerType.EC_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string>() { "6.1 x 6.1", "5.5 x 5.5", "4.9 x 4.9", "4.3 x 4.3", "3.6 x 3.6" };
                            case Unit.Imperial:
                                return new List<string>() { "20 x 20", "18 x 18", "16 x 16", "14 x 14", "12 x 12" };
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }
                        
                    }
                // EC_Quartz_Pendent returns exactly the same lists as EC_Pendent.
                case SprinklerType.EC_Quartz_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string>() { "6.1 x 6.1", "5.5 x 5.5", "4.9 x 4.9", "4.3 x 4.3", "3.6 x 3.6" };
                            case Unit.Imperial:
                                return new List<string>() { "20 x 20", "18 x 18", "16 x 16", "14 x 14", "12 x 12" };
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }
                    }
                // Two single values per unit; these strings are the keys GetPendentCoverage
                // matches for Quartz_Pendent.
                case SprinklerType.Quartz_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string>() { "4.6", "3.7" };
                            case Unit.Imperial:
                                return new List<string>() { "15", "12" };
                            default:
                                throw new NotImplementedException("unit not implemented yet");
                        }
                        
                    }
                case SprinklerType.SSU_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string>() { "3.7", "3" };
                            case Unit.Imperial:
                                return new List<string>() { "12", "10" };
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }

                    }
                // Same lists as SSU_Pendent, but only SSU_Quartz_Pendent's coverage depends on
                // which value is chosen.
                case SprinklerType.SSU_Quartz_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string>() { "3.7", "3" };
                            case Unit.Imperial:
                                return new List<string>() { "12", "10" };
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }
                        
                    }

                // Sidewall types and any other unlisted type reach this Exception.
                default:
                    throw new Exception("sprinkler does not exist!");
            }
        }


        /// <summary>
        /// Coverage depends on the spacing string for Quartz_Pendent and SSU_Quartz_Pendent, while
        /// SSU_Pendent ignores it. An unmatched spacing throws NotImplementedException here, unlike
        /// the plain Exception in GetSidewallCoverage.
        /// </summary>
        public static List<string> GetPendentCoverage(SprinklerType type, Unit unit, string? spacing = null)
        {

            switch (type)
            {
                case SprinklerType.Quartz_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                {
                                    // Metric "4.6" gives four options from "20.9" down to "12.1"
                                    // and "3.7" gives two. An Imperial value such as "15" with
                                    // Metric, or null, throws.
                                    return spacing == "4.6" ? new List<string> { "20.9", "18.6", "15.6", "12.1" } :
                                           spacing == "3.7" ? new List<string> { "9.3", "8.4" } :
                                           throw new NotImplementedException("Sprinkler coverage not found for spacing: " + spacing);

                                }
                            case Unit.Imperial:
                                {
                                    return spacing == "15" ? new List<string> { "225", "200", "168", "130" } :
                                           spacing == "12" ? new List<string> { "100", "90" } :
                                           throw new NotImplementedException("Sprinkler coverage not found for spacing: " + spacing);
                                }
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }
                    }
                // A single fixed option per unit, returned whatever spacing is passed, including
                // null.
                case SprinklerType.SSU_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                return new List<string> { "9.3" };
                            case Unit.Imperial:
                                return new List<string> { "100" };
                            default:
                                throw new NotImplementedException("Unit not yet implemented");
                        }
                    }
                case SprinklerType.SSU_Quartz_Pendent:
                    {
                        switch (unit)
                        {
                            case Unit.Metric:
                                // "3.7" offers two options and "3" offers one, so a smaller
                                // spacing narrows the choice.
                                return spacing == "3.7" ? new List<string>() { "12.1", "9.3" } :
                                        spacing == "3" ? new List<string> { "9.3" } :
                                        throw new NotImplementedException("Sprinkler coverage not found for spacing: " + spacing);
                            case Unit.Imperial:
                                return spacing == "12" ? new List<string>() { "130", "100" } :
                                        spacing == "10" ? new List<string> { "100" } :
                                      throw new NotImplementedException("Sprinkler coverage not found for spacing: " + spacing);
                            default:
                                throw new NotImplementedException("unit not implemented yet!");
                        }
                    }
                // EC_Pendent and EC_Quartz_Pendent both land here, as do all sidewall types, even
                // though the EC types have spacing lists.
                case SprinklerType.EC_Pendent:
                default:
                    throw new Exception($"{type} does not have a coverage");
            }
        }

       
    }
}
