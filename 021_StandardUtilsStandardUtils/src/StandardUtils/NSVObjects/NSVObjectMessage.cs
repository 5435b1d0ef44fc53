/*
 * Turns one object type into a display title and message text by filling placeholder tokens in a
 * per-type template. The constructor gets clearances from BRAVOTRAObjectGeometrics for the same
 * unit, standard and edition, builds the template dictionary, and picks a table reference by
 * edition and standard. It then substitutes the unit, the reference and the distance numbers into
 * the template's underscore-delimited tokens. ObjectMessage holds both the raw templates and the
 * filled result as an immutable title-and-content pair that compares by value.
 */
using PelnoFen.Enums;
using PelnoFen.Enums.BRAVOTRAObjects;
using StandardUtils.BRAVOTRAObjects;
using System;
using System.Collections.Generic;
using System.Linq;

namespace StandardUtils.NSVObjects
{
    /// <summary>
    /// Builds the display message for one object type once, at construction, from a fixed template
    /// per type and the clearances computed by BRAVOTRAObjectGeometrics for the same unit, standard and
    /// edition.
    /// </summary>
    public class NSVObjectMessage
    {
        private Unit _unit;
        private StandardEdition _standardEdition;
        private StandardName _standardName;
        private ObjectType _objectType;
        private BRAVOTRAObjectGeometrics _geometrics;
        private string _ceilingFanExceptionTable;


        /// <summary>
        /// Placeholder tokens in the templates. FindMessage swaps each one for a value with
        /// string.Replace, so a template must contain a token exactly as its value is spelled here.
        /// </summary>
        private const string TABLE_NUM = "_TABLE_NUM_";
        private const string CEILING_FAN_EXCEPTION = "_CEILING_FAN_EXCEPTION_";
        private const string CEILING_FAN_DISTANCE = "_CEILING_FAN_DIST_";
        private const string INTERMIDIATE_FRONT_DIST = "_INTERMEDIATE_FRONT_DIST_";
        private const string ORDINARY_FRONT_DIST = "_ORDINARY_FRONT_DIST_";
        private const string INTERMIDIATE_SIDE_DIST = "_INTERMEDIATE_SIDE_DIST_";
        private const string ORDINARY_SIDE_DIST = "_ORDINARY_SIDE_DIST_";
        private const string UNIT = "_UNIT_";
        /// <summary>
        /// The filled result for the constructor's type, assigned once in the constructor and
        /// read-only afterwards.
        /// </summary>
        public ObjectMessage Message { get; }
        /// <summary>
        /// The constructor replaces this initial empty dictionary with the one
        /// ConrstructMessageDict returns.
        /// </summary>
        private Dictionary<ObjectType,ObjectMessage> MessageDictionary=new Dictionary<ObjectType,ObjectMessage>();
        private string _tableNum = "";


        /// <summary>
        /// Order matters: the dictionary field must be filled before FindMessage runs, because
        /// FindMessage reads the field rather than a parameter, and the table number must exist
        /// before it is passed in. A type that has no template makes the constructor throw
        /// KeyNotFoundException.
        /// </summary>
        public NSVObjectMessage(Unit unit,StandardEdition standardEdition, StandardName standardName, ObjectType type)
        {
            _unit = unit;
            _standardEdition = standardEdition;
            _standardName = standardName;
            _objectType = type;
            _geometrics = new BRAVOTRAObjectGeometrics(unit, standardEdition, standardName, type);
            MessageDictionary = ConrstructMessageDict();
            _tableNum = GetTableNum(unit, standardEdition, standardName, type);
            _ceilingFanExceptionTable = GetCeilingFanTable(unit, standardEdition, standardName);

            Message = FindMessage(unit,type, _tableNum, _geometrics);
        }
        /// <summary>
        /// Returns the same reference for every unit, standard and edition; FindMessage calls it
        /// again to fill the ceiling fan exception token.
        /// </summary>
        private string GetCeilingFanTable(Unit unit, StandardEdition standardEdition, StandardName standardName)
        {
            return "8.2.5.3";
        }
        /// <summary>
        /// Dispatches first on edition, then on standard name. An edition or standard outside the
        /// listed cases yields the text TABLE NOT FOUND, which FindMessage inserts into the message
        /// as is rather than failing.
        /// </summary>
        private string GetTableNum(Unit unit, StandardEdition standardEdition, StandardName standardName, ObjectType type)
        {
            switch (standardEdition) {
                case StandardEdition.Ed2013:
                    return TablesFor2013(standardName);
                case StandardEdition.Ed2016: 
                    return TablesFor2016(standardName);
                case StandardEdition.Ed2019:
                    return TablesFor2019(standardName);
                case StandardEdition.Ed2022:
                    return TablesFor2022(standardName);
                case StandardEdition.Ed2025:
                    return TablesFor2025(standardName);
                default: return "TABLE NOT FOUND";
            }
        }
        /// <summary>
        /// The 2025 references differ from the 2022 ones only for NFPA13D.
        /// </summary>
        private string TablesFor2025(StandardName standardName)
        {
            switch(standardName) {
                case StandardName.NFPA13:
                    return "9.4.2.5(b)";
                case StandardName.NFPA13R:
                    return "7.5.6.3";
                case StandardName.NFPA13D:
                    return "6.2.3.4.3";
                default: return "TABLE NOT FOUND";
            }
        }

        private string TablesFor2022(StandardName standardName)
        {
            switch (standardName) {
                case StandardName.NFPA13:
                    return "9.4.2.5(b)";
                case StandardName.NFPA13R:
                    return "7.5.6.3";
                case StandardName.NFPA13D:
                    return "6.2.3.3.3";
                default: return "TABLE NOT FOUND";
            }
        }

        /// <summary>
        /// 2019 keeps the NFPA13R and NFPA13D references of the neighbouring editions, but its
        /// NFPA13 reference differs from both 2016 and 2022.
        /// </summary>
        private string TablesFor2019(StandardName standardName)
        {
            switch (standardName) {
                case StandardName.NFPA13:
                    return "9.4.2.5(c)";
                case StandardName.NFPA13R:
                    return "7.5.6.3";
                case StandardName.NFPA13D:
                    return "6.2.3.3.3";
                default: return "TABLE NOT FOUND";
            }
        }

        private string TablesFor2016(StandardName standardName)
        {
            switch (standardName) {
                case StandardName.NFPA13:
                    return "8.3.2.5(c)";
                case StandardName.NFPA13R:
                    return "7.5.6.3";
                case StandardName.NFPA13D:
                    return "6.2.3.3.3";
                default: return "TABLE NOT FOUND";
            }
        }

        /// <summary>
        /// 2013 returns the same references as 2016, and NFPA13R maps to one reference in every
        /// edition.
        /// </summary>
        private string TablesFor2013(StandardName standardName)
        {
            switch (standardName) {
                case StandardName.NFPA13:
                    return "8.3.2.5(c)";
                case StandardName.NFPA13R:
                    return "7.5.6.3";
                case StandardName.NFPA13D:
                    return "6.2.3.3.3";
                default: return "TABLE NOT FOUND";
            }
        }

        /// <summary>
        /// Builds a new dictionary of raw templates keyed by object type, with all tokens still in
        /// place. Dictionary.Add throws on a repeated key, so each type is added once, and only the
        /// types added here can be passed to the constructor.
        /// </summary>
        private Dictionary<ObjectType, ObjectMessage> ConrstructMessageDict()
        {
            
            Dictionary<ObjectType,ObjectMessage> MessageDictionary=new Dictionary<ObjectType,ObjectMessage>();
            string message, title;

            title = "Oven";
            // Tokens written inline in a literal must match the constants' values character for
            // character, because FindMessage replaces them by exact text.
            message = "Based on Table _TABLE_NUM_ the minimum distance between the edge of the oven and the Ordinary temperature sprinkler is _ORDINARY_FRONT_DIST_ _UNIT_, and from the Intermediate temperature sprinkler is _INTERMEDIATE_FRONT_DIST_ _UNIT_.\n";
            MessageDictionary.Add(ObjectType.Oven, new ObjectMessage(title, message));

            title = "Recessed Fireplace";
            // This two-part template needs both front and side values; FindMessage takes the side
            // values from the trapezoid widths.
            message = "The minimum distance between the Sprinkler and the recessed fireplace (" + TABLE_NUM + "):\n" +
                "    1- Front of recessed Fireplace: \r\n" +
                "    • Ordinary Temperature Sprinklers: " + ORDINARY_FRONT_DIST + " " + UNIT + "\r\n" +
                "    • Intermediate Temperature Sprinklers: " + INTERMIDIATE_FRONT_DIST + " " + UNIT + "\n" +
                "    2- Side of recessed Fireplace: \r\n" +
                "    • Ordinary Temperature Sprinklers: " + ORDINARY_SIDE_DIST + " " + UNIT + "\r\n" +
                "    • Intermediate Temperature Sprinklers: " + INTERMIDIATE_SIDE_DIST + " " + UNIT + "\n";
            MessageDictionary.Add(ObjectType.RecessedFireplace, new ObjectMessage(title, message));

            title = "Open Fireplace";
            message = "Based on Table _TABLE_NUM_ the minimum distance between the edge of the fireplace and the Ordinary temperature sprinkler is _ORDINARY_FRONT_DIST_ _UNIT_, and from the Intermediate temperature sprinkler is _INTERMEDIATE_FRONT_DIST_ _UNIT_.\n";
            MessageDictionary.Add(ObjectType.OpenFireplace, new ObjectMessage(title, message));

            title = "Ceiling fan";
            // The ceiling fan template uses its own tokens: the distance comes from
            // RestricedOffset and the exception reference from GetCeilingFanTable, while TABLE_NUM
            // still gets the edition's table reference.
            message = "According to section " + TABLE_NUM + ", the sprinkler shall be located at least " + CEILING_FAN_DISTANCE + " " + UNIT + " away from the ceiling fan unless the requirements of " + CEILING_FAN_EXCEPTION + " are met.\n";
            MessageDictionary.Add(ObjectType.CeilingFan, new ObjectMessage(title, message));

            // One template string is shared by all four lighting types; only the title tells high
            // wattage from low wattage.
            string lightMessage = "Based on Table _TABLE_NUM_ the minimum distance between the edge of the lighting and the Ordinary temperature sprinkler is _ORDINARY_FRONT_DIST_ _UNIT_, and from the Intermediate temperature sprinkler is _INTERMEDIATE_FRONT_DIST_ _UNIT_.\n";
            string title_high_wattage_lighting = "High Wattage Lighting";
            MessageDictionary.Add(ObjectType.HWLightingCircle, new ObjectMessage(title_high_wattage_lighting, lightMessage));
            MessageDictionary.Add(ObjectType.HWLightingSquare, new ObjectMessage(title_high_wattage_lighting, lightMessage));

            string title_low_wattage_lighting = "Low Wattage Lighting";
            MessageDictionary.Add(ObjectType.LWLightingCircle, new ObjectMessage(title_low_wattage_lighting, lightMessage));
            MessageDictionary.Add(ObjectType.LWLightingSqaure, new ObjectMessage(title_low_wattage_lighting, lightMessage));

            title = "Wall Mounted Diffuser";
            message = "The minimum distance between the Sprinkler and the wall mounted diffuser (" + TABLE_NUM+"):\n" +
                "    1- Front of diffuser: \r\n" +
                "    • Ordinary Temperature Sprinklers: " + ORDINARY_FRONT_DIST + " " + UNIT + "\r\n" +
                "    • Intermediate Temperature Sprinklers: " + INTERMIDIATE_FRONT_DIST + " " + UNIT + "\n" +
                "    2- Side of diffuser: \r\n" +
                "    • Ordinary Temperature Sprinklers: " + ORDINARY_SIDE_DIST + " " + UNIT + "\r\n" +
                "    • Intermediate Temperature Sprinklers: " + INTERMIDIATE_SIDE_DIST + " " + UNIT + "\n";
            MessageDictionary.Add(ObjectType.WallMountedDiffuser, new ObjectMessage(title, message));

            string ceilingDiffuserTitle = "Ceiling Mounted diffuser";
            string ceilingMessage = "Based on Table _TABLE_NUM_ the minimum distance between the edge of the diffuser and the Ordinary temperature sprinkler is _ORDINARY_FRONT_DIST_ _UNIT_, and from the Intermediate temperature sprinkler is _INTERMEDIATE_FRONT_DIST_ _UNIT_.\n";
            // Both ceiling diffuser shapes share one title and one template.
            MessageDictionary.Add(ObjectType.HighCeilingDiffuserSquare, new ObjectMessage(ceilingDiffuserTitle, ceilingMessage));
            MessageDictionary.Add(ObjectType.HighCeilingDiffuserCircle, new ObjectMessage(ceilingDiffuserTitle, ceilingMessage));


            return MessageDictionary;
        }
        /// <summary>
        /// Fills tokens in a fixed order: unit and table reference first, then distances chosen by
        /// offset shape, then the ceiling fan tokens. Replace leaves the text unchanged when a
        /// token is absent, so every step runs for every type. Strings are immutable, so the stored
        /// template stays intact and a new ObjectMessage is returned.
        /// </summary>
        private ObjectMessage FindMessage(Unit unit,ObjectType type,string tableName,BRAVOTRAObjectGeometrics geometrics)
        {
            ObjectMessage dictMessage = MessageDictionary[type];
            string title = dictMessage.Title;
            string content = dictMessage.Content;
            // Any unit other than Inch is reported as millimetres.
            string unitStr = unit == Unit.Inch ? "inch" : "mm";
            content = content.Replace(UNIT, unitStr);
            content = content.Replace(TABLE_NUM,tableName);
            // For a trapezoid, side tokens take widths and front tokens take lengths. The
            // intermediate-temperature tokens read TrapizoidRestricted and the
            // ordinary-temperature tokens read TrapizoidIntermediate.
            if (geometrics.OffsetShape == OffsetShape.Trapizoid) {
                content = content.Replace(INTERMIDIATE_SIDE_DIST, geometrics.TrapizoidRestricted.Width.ToString());
                content = content.Replace(INTERMIDIATE_FRONT_DIST, geometrics.TrapizoidRestricted.Length.ToString());
                content = content.Replace(ORDINARY_SIDE_DIST, geometrics.TrapizoidIntermediate.Width.ToString());
                content = content.Replace(ORDINARY_FRONT_DIST, geometrics.TrapizoidIntermediate.Length.ToString());
            }
            else {
                // Single offsets fill the front tokens. Example: in Inch, with RestricedOffset
                // printing as 36 and IntermediateOffset as 12, the oven text reads ordinary 12
                // inch and intermediate 36 inch.
                content = content.Replace(INTERMIDIATE_FRONT_DIST, geometrics.RestricedOffset.ToString());
                content = content.Replace(ORDINARY_FRONT_DIST, geometrics.IntermediateOffset.ToString());
            }

            string exceptionTable = GetCeilingFanTable(unit, _standardEdition, _standardName);
            // The ceiling fan minimum distance reuses the restricted offset, the same value the
            // intermediate front token gets in the non-trapezoid branch.
            content = content.Replace(CEILING_FAN_DISTANCE, geometrics.RestricedOffset.ToString());
            content = content.Replace(CEILING_FAN_EXCEPTION,exceptionTable);
            return new ObjectMessage(title, content);
        }

    }
    /// <summary>
    /// A title and content pair whose setters are private and assigned only in the constructor, so
    /// its hash stays stable while the instance is held in a hashed collection.
    /// </summary>
    public class ObjectMessage
    {
        public string Title { get; private set; }
        public string Content { get; private set; }
        public ObjectMessage(string title, string content)
        {
            this.Title = title;
            this.Content = content;
        }
        /// <summary>
        /// Two messages are equal when both strings match ordinally, and a null string equals only
        /// another null.
        /// </summary>
        public override bool Equals(object obj)
        {
            return obj is ObjectMessage message &&
                   Title == message.Title &&
                   Content == message.Content;
        }

        public override int GetHashCode()
        {
            // Hashes the same two strings that Equals compares, so equal messages hash alike. In
            // an unchecked context the multiplications wrap on overflow, and a null string
            // contributes 0.
            int hashCode = 1605510135;
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Title);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Content);
            return hashCode;
        }
    }
}
