/*
 * Looks up the clearance offsets for one ceiling object from its object type, unit system,
 * standard edition and standard name. All values are computed once in the constructor and exposed
 * as read-only properties. The constructor stores the three settings in fields first, because
 * every private lookup reads those fields rather than taking arguments. It then picks a shape and
 * fills either the restricted and intermediate integer offsets or the two trapezoid length/width
 * pairs. SI values depend on the edition and on whether a domestic standard is NFPA13, while US
 * values ignore both, and any lookup failure is rethrown as a plain Exception carrying only the
 * message.
 */
using System;
using PelnoFen.Enums.BRAVOTRAObjects;
using PelnoFen.Enums;

namespace StandardUtils.BRAVOTRAObjects
{


    public class BRAVOTRAObjectGeometrics
    {

        /// <summary>
        /// Assigned in the constructor before any lookup runs; every private offset method branches
        /// on these three values, so they must be set first.
        /// </summary>
        private Unit _unit;
        private StandardEdition _standardEdition;
        private StandardName _standardName;

        /// <summary>
        /// Chosen from the object type alone by GetOffsetShape, independent of unit, edition and
        /// standard name.
        /// </summary>
        public OffsetShape OffsetShape { get; }
        /// <summary>
        /// Filled only for Obstruction and TrapezoidalSmall; for every other type both pairs stay
        /// (0, 0).
        /// </summary>
        public (int Length, int Width) TrapizoidRestricted { get; private set; }
        public (int Length, int Width) TrapizoidIntermediate { get; private set; }
        /// <summary>
        /// Left 0 for Obstruction and TrapezoidalSmall; IntermediateOffset is also left 0 for
        /// LargeWattage, which gets only a restricted value.
        /// </summary>
        public int RestricedOffset { get; private set; }
        public int IntermediateOffset { get; private set; }

        public BRAVOTRAObjectGeometrics(Unit unit, StandardEdition standardEdition, StandardName standardName, ObjectType type)
        {
            _unit = unit;
            _standardEdition = standardEdition;
            _standardName = standardName;

            OffsetShape = GetOffsetShape(type);

            try
            {
                switch (type)
                {
                    // LargeWattage takes only the restricted offset; GetIntermediateOffset has no
                    // LargeWattage case and would throw NotImplementedException for it.
                    case ObjectType.LargeWattage:
                        RestricedOffset = GetRestrictedOffset(type);
                        break;
                    case ObjectType.Obstruction:
                    case ObjectType.TrapezoidalSmall:
                        TrapizoidRestricted = GetTrapizoidRestrictedOffset(type);
                        TrapizoidIntermediate = GetTrapizoidIntermediateOffset(type);
                        break;
                    // Every other type needs both values; a type missing from either lookup switch
                    // throws NotImplementedException, which the catch below rewraps.
                    default:
                        RestricedOffset = GetRestrictedOffset(type);
                        IntermediateOffset = GetIntermediateOffset(type);
                        break;
                }

                if (OffsetShape == OffsetShape.None)
                    throw new ArgumentException("offset shape is not defined!");
            }
            catch (Exception e)
            {
                // Rewraps any failure, including the ArgumentException and NotImplementedException
                // thrown by the lookups, as a base Exception with a prefixed message; the original
                // is not attached as InnerException, so callers can match only on the text.
                throw new Exception("Error during setting Object Geometrics: " + e.Message);
            }
        }
        /// <summary>
        /// Public and static so a shape can be asked for without building an instance; any type not
        /// listed as circular or trapezoid falls to Rectangular, so an unknown type is not rejected
        /// here but later, in the offset lookups.
        /// </summary>
        public static OffsetShape GetOffsetShape(ObjectType objType)
        {
            switch (objType)
            {
                case ObjectType.LargeWattage:
                case ObjectType.HighWattage:
                case ObjectType.LowWattage:
                case ObjectType.RoundDiffuser:
                    return OffsetShape.Circular;
                case ObjectType.Obstruction:
                case ObjectType.TrapezoidalSmall:
                    return OffsetShape.Trapezoid;
                default:
                    return OffsetShape.Rectangular;
            }
        }

        /// <summary>
        /// SI values come in three tiers: International uses the inch value times 25.4 rounded (18
        /// in gives 457.2, so 457), domestic NFPA13 has its own set (460), and any other
        /// combination uses the inch value times 25 (18 × 25 = 450).
        /// </summary>
        private (int Length, int Width) GetTrapizoidRestrictedOffset(ObjectType type)
        {


            switch (type)
            {
                case ObjectType.Obstruction:

                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return (457, 305);
                        // Domestic with another standard name, and any edition other than
                        // International or Domestic, fall through to the else values.
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return (460, 305);
                        else
                            return (450, 300);
                    }
                    else
                    {
                        // US values are inches and do not vary with edition or standard name.
                        return (18, 12);
                    }
                case ObjectType.TrapezoidalSmall:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return (914, 305);
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return (915, 305);
                        else
                            return (900, 300);
                    }
                    else
                    {
                        return (36, 12);
                    }

                default:
                    // The constructor calls this only for the two trapezoid types, so this guards
                    // direct calls with any other type.
                    throw new ArgumentException($"{type} does not have a trapizoid offset!");
            }
        }

        /// <summary>
        /// Same unit and edition rules as the restricted trapezoid; US Obstruction gives (36, 24)
        /// in, and SI the same 914 (36 in) by 610 (24 in).
        /// </summary>
        private (int Length, int Width) GetTrapizoidIntermediateOffset(ObjectType type)
        {
            switch (type)
            {
                case ObjectType.Obstruction:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return (914, 610);
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return (915, 610);
                        else
                            return (900, 600);
                    }
                    else
                    {
                        return (36, 24);
                    }

                case ObjectType.TrapezoidalSmall:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return (1524, 914);
                        // Here the NFPA13 length equals the International 1524 and only the width
                        // differs (915 against 914).
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return (1524, 915);
                        else
                            return (1500, 900);
                    }
                    else
                    {
                        return (60, 36);
                    }

                default:
                    throw new ArgumentException($"{type} does not have a trapizoid offset!");
            }
        }
        /// <summary>
        /// Paired types (HighWattage with RectangleHiWattage, LowWattage with RoundLoHiWattage,
        /// Diffuser with RoundDiffuser) share one helper each, so both members of a pair get the
        /// same number.
        /// </summary>
        private int GetRestrictedOffset(ObjectType type)
        {
            switch (type)
            {
                case ObjectType.MediumSize:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return 229;
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return 230;
                        else
                            return 225;
                    }
                    else
                    {
                        return 9;
                    }

                // LargeWattage ignores edition and standard name: SI gives 914, US gives 36.
                case ObjectType.LargeWattage:
                    if (_unit == Unit.Si)
                    {
                        return 914;
                    }
                    else
                    {
                        return 36;
                    }
                case ObjectType.HighWattage:
                    return GetRestrictedLightingHiWatt();
                case ObjectType.RectangleHiWattage:
                    return GetRestrictedLightingHiWatt();
                case ObjectType.LowWattage:
                    return GetRestrictedLightingLowWatt();
                case ObjectType.RoundLoHiWattage:
                    return GetRestrictedLightingLowWatt();
                case ObjectType.Diffuser:
                    return GetRestrictedDiffuser();
                case ObjectType.RoundDiffuser:
                    return GetRestrictedDiffuser();
                // Appliance has two SI results: International gives 305 and every other edition,
                // NFPA13 or not, gives 300.
                case ObjectType.Appliance:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return 305;
                        else if (_standardEdition == StandardEdition.Domestic)
                        {
                            return 300;
                        }
                        else
                            return 300;
                    }
                    else
                    {
                        return 12;
                    }
                default:
                    // Reached by Obstruction, TrapezoidalSmall or any unlisted type; the
                    // constructor's catch turns this into a plain Exception.
                    throw new NotImplementedException($"{type} does not have a rectangular/circular offset!");

            }

        }

        /// <summary>
        /// Mirrors GetRestrictedOffset with the larger intermediate values but has no LargeWattage
        /// case, so that type lands in the default throw.
        /// </summary>
        private int GetIntermediateOffset(ObjectType type)
        {
            switch (type)
            {
                case ObjectType.MediumSize:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return 457;
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return 460;
                        else
                            return 450;
                    }
                    else
                    {
                        return 18;
                    }

                case ObjectType.HighWattage:
                    return GetIntermediateLightingHighWatt();
                case ObjectType.RectangleHiWattage:
                    return GetIntermediateLightingHighWatt();

                case ObjectType.LowWattage:
                    return GetIntermediateLightingLowWatt();
                case ObjectType.RoundLoHiWattage:
                    return GetIntermediateLightingLowWatt();

                case ObjectType.Diffuser:
                    return GetIntermediateDiffuser();
                case ObjectType.RoundDiffuser:
                    return GetIntermediateDiffuser();

                // Appliance follows the three-tier SI pattern here: 914 International, 915
                // domestic NFPA13, 900 otherwise; US gives 36.
                case ObjectType.Appliance:
                    if (_unit == Unit.Si)
                    {
                        if (_standardEdition == StandardEdition.International)
                            return 914;
                        if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                            return 915;
                        else
                            return 900;
                    }
                    else
                    {
                        return 36;
                    }

                default:
                    throw new NotImplementedException($"{type} does not have a rectangular/circular offset!");
            }
        }
        /// <summary>
        /// SI International gives 76; both remaining SI branches give 75, so the NFPA13 test does
        /// not change this result.
        /// </summary>
        private int GetRestrictedLightingLowWatt()
        {
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 76;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 75;
                else
                    return 75;
            }
            else
            {
                return 3;
            }
        }

        private int GetIntermediateLightingLowWatt()
        {
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 152;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 155;
                else
                    return 150;
            }
            else
            {
                return 6;
            }
        }
        /// <summary>
        /// Returns the same numbers as GetRestrictedDiffuser (305, 305, 300, US 12).
        /// </summary>
        private int GetIntermediateLightingHighWatt()
        {
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 305;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 305;
                else
                    return 300;
            }
            else
            {
                return 12;
            }
        }
        /// <summary>
        /// The restricted high-wattage values equal the intermediate low-wattage ones (152, 155,
        /// 150, US 6).
        /// </summary>
        private int GetRestrictedLightingHiWatt()
        {
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 152;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 155;
                else
                    return 150;
            }
            else
            {
                return 6;
            }
        }
        private int GetRestrictedDiffuser()
        {
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 305;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 305;
                else
                    return 300;
            }
            else
            {
                return 12;
            }
        }

        /// <summary>
        /// International 610 mm is written out, not derived from the restricted value.
        /// </summary>
        private int GetIntermediateDiffuser()
        {
            // SI fallback and US results are twice the restricted diffuser values (600 against
            // 300, 24 against 12).
            if (_unit == Unit.Si)
            {
                if (_standardEdition == StandardEdition.International)
                    return 610;
                if (_standardEdition == StandardEdition.Domestic && _standardName == StandardName.NFPA13)
                    return 610;
                else
                    return 600;
            }
            else
            {
                return 24;
            }
        }

    }
}
