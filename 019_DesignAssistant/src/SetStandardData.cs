/*
 * Copies six InputData values into StandardUtils.Standard in one call, so the argument order must
 * match that method's parameters.
 */
using StandardUtils;

namespace Design_Assistant
{
    static class SetStandardData
    {
        public static void FromInputData()
        {
            Standard.SetStandardData(InputData.DeflectorToCeiling, InputData.SprinklerOrientation, InputData.Unit,
                InputData.StandardEdition, InputData.StandardName, InputData.SprinklerType);
        }
    }
}
