/*
 * Limits object snapping to chosen entities by overruling snap-point lookup for every entity
 * class. SuppressOsnapOverrule registers itself on construction, removes itself on dispose, and
 * passes a snap request to the default behaviour only when the subclass's CanOsnap agrees.
 * SprinklerSnap allows snaps just on listed sprinkler and valve blocks and on lines in two fire
 * layers.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.ConstrainedExecution;
using PelnoFen;

namespace Pipe
{
    public abstract class SuppressOsnapOverrule : OsnapOverrule
    {
        public SuppressOsnapOverrule() 
        {
            // Registered against Entity, so every entity type passes through the checks below
            // while this object is registered.
            Overrule.AddOverrule(RXObject.GetClass(typeof(Entity)), this, true);
        }

        public abstract bool CanOsnap(Entity entity, ObjectSnapModes osnapMode);

        public override void GetObjectSnapPoints(Entity entity, ObjectSnapModes snapMode, 
            IntPtr gsSelectionMark, Point3d pickPoint, Point3d lastPoint, Matrix3d viewTransform,
            Point3dCollection snapPoints, IntegerCollection geometryIds)
        {
            // When CanOsnap refuses, snapPoints is left as it is, so the entity offers no snap
            // points from this path.
            if (CanOsnap(entity, snapMode)) 
            {
                base.GetObjectSnapPoints(entity, snapMode, gsSelectionMark, pickPoint, 
                    lastPoint, viewTransform, snapPoints, geometryIds);
            }
        }

        /// <summary>
        /// This overload handles entities reached inside a block insert, given the insertion
        /// transform, and applies the same check.
        /// </summary>
        public override void GetObjectSnapPoints(Entity entity, ObjectSnapModes snapMode,
            IntPtr gsSelectionMark, Point3d pickPoint, Point3d lastPoint, Matrix3d viewTransform,
            Point3dCollection snapPoints, IntegerCollection geometryIds, Matrix3d insertionMat)
        {
            if (CanOsnap(entity, snapMode))
            {
                base.GetObjectSnapPoints(entity, snapMode, gsSelectionMark, pickPoint,
                    lastPoint, viewTransform, snapPoints, geometryIds, insertionMat);
            }
        }
        protected override void Dispose(bool A_0)
        {
            // Unregistering here lets snapping return to normal once the overrule is disposed.
            Overrule.RemoveOverrule(RXObject.GetClass(typeof(Entity)), this);
            base.Dispose(A_0);
        }
    }

    public class SprinklerSnap : SuppressOsnapOverrule
    {
        List<string> snappingBlocks = new List<string>();
        List<string> layers = new List<string> { Enums.NSVLayers.fire_SPRINKLERS.ToString(),
                                                    Enums.NSVLayers.fire_SPRINKLER_HEADER.ToString()};
        public SprinklerSnap()
        {
            snappingBlocks.AddRange(NSVLibUtils.BlockDefs.GetNSVSprinklerBlocks());
            snappingBlocks.AddRange(NSVLibUtils.BlockDefs.GetUserSprinklerBlocks());
            snappingBlocks.AddRange(NSVLibUtils.BlockDefs.GetNSVValveBlocks());
            snappingBlocks.AddRange(NSVLibUtils.BlockDefs.GetUserValveBlocks());
        }

        public override bool CanOsnap(Entity entity, ObjectSnapModes osnapMode)
        {
            if (entity is BlockReference blkRef)
            {
                string blkName = blkRef.Name;
                // This is an exact, case-sensitive match of the reference's name against the names
                // gathered in the constructor.
                return snappingBlocks.Contains(blkName);
            }
            else if (entity is Line line)
            {
                return layers.Contains(line.Layer);
            }

            // Any other entity type, such as a polyline or circle, gets no snap points.
            return false;
        }
    }
}
