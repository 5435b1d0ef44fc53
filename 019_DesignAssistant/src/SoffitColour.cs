using System.Collections.Generic;
using Design_Assistant.Sprinkler;

namespace Design_Assistant
{
    /// <summary>
    /// Colours every soffit of every structure for the given sprinkler. The isPendent flag chooses
    /// between the pendent and the sidewall colouring rule.
    /// </summary>
    static class SoffitColour
    {
        
        public static void SetSoffitColor(AbstractSprinkler sprinkler, List<SoffitStructure> soffitStructures, bool isPendent)
        {

            foreach (var structure in soffitStructures)
            {                               
                foreach (Soffit soffit in structure.Soffits)
                {
                    // Only false selects the sidewall rule; true selects the pendent rule.
                    if (isPendent == false)
                    {
                        soffit.SetSoffitColorIndexForSidewallSprinkler(sprinkler);
                    }
                    else
                    {
                        soffit.SetSoffitColorIndexForPendentSprinkler(sprinkler);
                    }
                }
                // Each structure's mesh colours are refreshed once, after all of its soffits have
                // their colour index set.
                structure.SetMeshColors();
            }
        }
    }
}
