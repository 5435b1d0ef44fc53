/*
 * Builds the intermediate and restricted zone regions around a drawing object and hatches them.
 * The shape comes from BRAVOTRAObjectGeometrics for the unit, standard and object type: a control
 * sphere gets only a restricted circle, other objects get circular, rectangular or, in the second
 * constructor, trapezoidal offsets. The second constructor also stores copies of the wall and
 * soffits in Structures and clips both regions to the wall.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using StandardUtils.BRAVOTRAObjects;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using PelnoFen;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using Autodesk.AutoCAD.Geometry;

namespace GardaVik.Objects
{
    public class Zone
    {
        /// <summary>
        /// Both regions start as new Region objects and keep them whenever a branch below doesn't
        /// replace them.
        /// </summary>
        public Region IntermediateRegion { get; private set; } = new Region();
        public Region RestrictedRegion { get; private set; } = new Region();
        /// <summary>
        /// Each hatch stays null unless its region ends up with a positive area.
        /// </summary>
        public Hatch IntermediateHatch, RestrictedHatch;


        /// <summary>
        /// Unlike the second constructor, doesn't touch Structures or clip to a wall, and has no
        /// trapezoidal case, so a trapezoidal shape falls through to the rectangular offset.
        /// </summary>
        public Zone(Enums.Unit unit, Enums.BRAVOTRAObjects.ObjectType type, Entity entity, StandardEdition standardEdition, StandardName standardName)
        {
            InputData.Unit = unit;
            var db = Application.DocumentManager.MdiActiveDocument.Database;
            BRAVOTRAObjectGeometrics geometrics;
            try
            {
                geometrics = new BRAVOTRAObjectGeometrics(unit, standardEdition, standardName, type);
            }
            catch (System.Exception e)
            {
                throw e;
            }
            if (type == Enums.BRAVOTRAObjects.ObjectType.ControlSphere)
                RestrictedRegion = new Circle((entity as Circle).Center, Vector3d.ZAxis, geometrics.RestricedOffset).ToRegion();
            else if (geometrics.OffsetShape == Enums.BRAVOTRAObjects.OffsetShape.Circular)
            {
                IntermediateRegion = OffsetCreator.Circular(entity as Circle, geometrics.IntermediateOffset);
                RestrictedRegion = OffsetCreator.Circular(entity as Circle, geometrics.RestricedOffset);
            }
            else
            {
                IntermediateRegion = OffsetCreator.Rectangular((entity.Clone() as Polyline), geometrics.IntermediateOffset);
                RestrictedRegion = OffsetCreator.Rectangular((entity.Clone() as Polyline), geometrics.RestricedOffset);
            }

            if (IntermediateRegion != null && IntermediateRegion.Area > 0)
                IntermediateHatch = IntermediateRegion.ToHatch(20, 75);

            if (RestrictedRegion != null && RestrictedRegion.Area > 0)
                RestrictedHatch = RestrictedRegion.ToHatch(10, 45);
        }

        public Zone(Enums.Unit unit, Enums.BRAVOTRAObjects.ObjectType type, Entity entity, StandardEdition standardEdition, StandardName standardName, Polyline wallPl, System.Collections.Generic.IEnumerable<Polyline> soffitStructures)
        {

            // Copies are stored so later edits to the caller's objects don't change the shared
            // state; this must happen before CreateTrapezoid, which reads Structures.Wall.
            // soffitStructures must not be null, since Select throws on a null source.
            Structures.Wall = wallPl == null ? null : (Polyline)wallPl.Clone();
            Structures.SoffitStructutes = soffitStructures.Select(item => (Polyline)item.Clone()).ToList();
            InputData.Unit = unit;
            var db = Application.DocumentManager.MdiActiveDocument.Database;
            BRAVOTRAObjectGeometrics geometrics;
            try
            {
                geometrics = new BRAVOTRAObjectGeometrics(unit, standardEdition, standardName, type);
            }
            catch (System.Exception e)
            {
                throw e;
            }
            if (type == Enums.BRAVOTRAObjects.ObjectType.ControlSphere)
                RestrictedRegion = new Circle((entity.Clone() as Circle).Center, Vector3d.ZAxis, geometrics.RestricedOffset).ToRegion();
            else if (geometrics.OffsetShape == Enums.BRAVOTRAObjects.OffsetShape.Trapizoidal)
            {
                // With no wall the constructor returns here, leaving both regions at their initial
                // values and no hatches.
                if(wallPl==null)
                    return;
                // The geometrics give (height, base); CreateTrapezoid takes base, then height.
                IntermediateRegion = TrapizoidCreator.CreateTrapezoid((entity.Clone() as Polyline), geometrics.TrapizoidIntermediate.Width, geometrics.TrapizoidIntermediate.Length, InputData.Unit);
                RestrictedRegion = TrapizoidCreator.CreateTrapezoid((entity.Clone() as Polyline), geometrics.TrapizoidRestricted.Width, geometrics.TrapizoidRestricted.Length, InputData.Unit);
            }
            else if (geometrics.OffsetShape == Enums.BRAVOTRAObjects.OffsetShape.Circular)
            {
                IntermediateRegion = OffsetCreator.Circular((entity.Clone() as Circle), geometrics.IntermediateOffset);
                RestrictedRegion = OffsetCreator.Circular((entity.Clone() as Circle), geometrics.RestricedOffset);
            }
            else
            {
                IntermediateRegion = OffsetCreator.Rectangular((entity.Clone() as Polyline), geometrics.IntermediateOffset);
                RestrictedRegion = OffsetCreator.Rectangular((entity.Clone() as Polyline), geometrics.RestricedOffset);
            }

            // Each zone is clipped in place to the wall region, so only its part inside the room is
            // kept.
            if (IntermediateRegion != null && wallPl != null)
                IntermediateRegion.BooleanOperation(BooleanOperationType.BoolIntersect, wallPl.ToRegion());
            if (RestrictedRegion != null && wallPl != null)
                RestrictedRegion.BooleanOperation(BooleanOperationType.BoolIntersect, wallPl.ToRegion());


            // Clipping leaves zero area when the zone lies wholly outside the wall, and then no
            // hatch is made.
            if (IntermediateRegion != null && IntermediateRegion.Area > 0)
                IntermediateHatch = IntermediateRegion.ToHatch(20, 75);

            if (RestrictedRegion != null && RestrictedRegion.Area > 0)
                RestrictedHatch = RestrictedRegion.ToHatch(10, 45);

        }

    }
}
