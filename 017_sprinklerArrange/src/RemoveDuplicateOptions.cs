using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using System.Linq;

namespace sprinklerArrange
{
    /// <summary>
    /// This class is to Remove the duplicate combination 
    /// like 
    /// combination 1  15 x 10
    /// combination 2  10 x 15
    /// This is because sprinkler arrangement is going to be the same in this case
    /// </summary>
    public class RemoveDuplicateOptions
    {
        public List<LayoutOptions> Options = new();

        /// <summary>
        /// Works on the list passed in and changes it in place; Options refers to that same list,
        /// not a copy.
        /// </summary>
        public RemoveDuplicateOptions(List<LayoutOptions> layoutOptions) 
        {
            // Let's remove the options with similar coverage and quantity 
            List<LayoutOptions> removeOptList = new List<LayoutOptions>();
            for (int i = 0; i < layoutOptions.Count; i++)
            {
                for (int j = 0; j < layoutOptions.Count; j++)
                {
                    if (i != j)
                    {
                        // Two options count as duplicates when both spacings and the sprinkler
                        // total match exactly, compared as doubles without tolerance.
                        if (layoutOptions[i].sprDistInXAxis == layoutOptions[j].sprDistInXAxis
                            && layoutOptions[i].sprDistinYAxis == layoutOptions[j].sprDistinYAxis
                            && layoutOptions[i].TotalSprinklers == layoutOptions[j].TotalSprinklers)
                        {
                            // Only one representative of each duplicate group is kept, so the
                            // second pass runs once per group.
                            if (!Contains(removeOptList,layoutOptions[j]))
                            removeOptList.Add(layoutOptions[j]);
                        }
                    }
                }
            }

            // Now let's remove 1 similar combination from the list          

            List<LayoutOptions> tobeRemoved = new List<LayoutOptions>();
            foreach (LayoutOptions item in removeOptList)
            {
                bool wantRemove = true;
                // The first match in the list is kept; every later match is queued for removal.
                for (int i = 0; i < layoutOptions.Count; i++)
                {
                    if (layoutOptions[i].sprDistInXAxis == item.sprDistInXAxis
                           && layoutOptions[i].sprDistinYAxis == item.sprDistinYAxis
                           && layoutOptions[i].TotalSprinklers == item.TotalSprinklers)
                    {
                        if (wantRemove)
                        {
                            wantRemove = false;
                        }
                        else
                        {
                            tobeRemoved.Add(layoutOptions[i]);
                        }
                    }
                }
            }
            foreach (LayoutOptions item in tobeRemoved)
            {
                // List.Remove uses the default (reference) equality of LayoutOptions.
                layoutOptions.Remove(item);
            }


            this.Options = layoutOptions;
        }

        public bool Contains(List<LayoutOptions> removeOptList, LayoutOptions layoutOptions)
        {
            foreach (LayoutOptions option in removeOptList)
            {
                if (option.sprDistInXAxis == layoutOptions.sprDistInXAxis
                    && option.sprDistinYAxis == layoutOptions.sprDistinYAxis
                    && option.TotalSprinklers == layoutOptions.TotalSprinklers)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
