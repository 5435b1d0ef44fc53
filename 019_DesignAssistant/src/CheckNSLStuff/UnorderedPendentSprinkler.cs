/*
 * A pendent sprinkler whose reported shadow leaves out area that other sprinklers already cover.
 * The override unites the mesh and wall shadows, subtracts the supplied combined region, colours
 * the result against MaxShadow, and builds a text label showing the area at the sprinkler's
 * position.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Design_Assistant.Sprinkler;
using System;
using System.Collections.Generic;
using PelnoFen.Enums;

namespace Design_Assistant.CheckNSLStuff
{
    class UnorderedPendentSprinkler : PendentSprinkler
    {
        /// <summary>
        /// The constructor replaces this initial empty region with its argument. That argument may
        /// be null, in which case the subtraction is skipped.
        /// </summary>
        protected Region CombinedArea = new Region();
        public UnorderedPendentSprinkler(Polyline WallPolyline, List<SoffitStructure> soffitStructures, 
            bool isCeilingPocketApplicable, bool isSmallRoom, Region CombinedArea) : 
            base(WallPolyline, soffitStructures, isCeilingPocketApplicable, isSmallRoom)
        {
            this.CombinedArea = CombinedArea;
        }
        protected override void SetTotalShadowAndShadowInfo()
        {
            // A null mesh shadow becomes an empty region so that Clone and Area below still work.
            if (MeshShadow == null)
            {
                MeshShadow = new Region();
            }

            // Working on clones keeps MeshShadow, WallShadow and CombinedArea unchanged by the
            // boolean operations.
            TotalShadow = MeshShadow.Clone() as Region;
            TotalShadow.BooleanOperation(BooleanOperationType.BoolUnite, WallShadow.Clone() as Region);
            
            if (CombinedArea != null)
            {
                SubtractCombinedArea(TotalShadow);
            }
            
            // 240 (red) above MaxShadow, otherwise 150 (green), matching BASE_COLORS. The label is
            // red or colour index 0.
            TotalShadow.ColorIndex = (TotalShadow.Area > MaxShadow) ? 240 : 150;
            ShadowInfo = new DBText();
            ShadowInfo.ColorIndex = (TotalShadow.ColorIndex == 240) ? 240 : 0;
            double areaDouble = TotalShadow.Area;
            string uom;
            if (InputData.Unit == Unit.Metric)
            {
                uom = "m²";
                // For example, an area of 2,500,000 becomes 2.5 m²; in imperial, 28,800 / 144
                // becomes 200 ft².
                areaDouble = areaDouble / 1000000;
                areaDouble = Math.Round(areaDouble, 2); //round
            }
            else
            {
                uom = "ft²";
                areaDouble = areaDouble / 144;
                areaDouble = Math.Round(areaDouble, 2); //round
            }
            // This gives labels such as "Wall & Soffit Shadow: 2.5 m²", or "Wall Shadow: 2.5 m²"
            // when the mesh shadow has no area.
            string soffitAreaDouble = MeshShadow.Area > 0 ? $" & Soffit" : "";
            ShadowInfo.TextString = $"Wall{soffitAreaDouble} Shadow: {areaDouble} {uom}";
            ShadowInfo.Height = (double)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("viewsize") / 70;
            ShadowInfo.Position = Position;
        }
        /// <summary>
        /// Subtracts a clone, so the shared combined region stays intact for other sprinklers.
        /// </summary>
        private void SubtractCombinedArea(Region totalShadow)
        {
            Region fitCombinedArea = CombinedArea.Clone() as Region;
            totalShadow.BooleanOperation(BooleanOperationType.BoolSubtract, fitCombinedArea);
        }
    }
}
