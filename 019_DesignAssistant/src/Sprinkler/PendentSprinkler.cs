/*
 * Models a pendent sprinkler whose block, coverage area and shadow regions follow its position
 * inside a room. The constructor reads sizes and blocks from InputData and builds the room region
 * once. SetMovementBoundaries then picks the outlines the head may move within and its start
 * position, and it asks the user only when soffits exist and no ceiling pocket rule applies. Each
 * Position assignment clamps the point to those outlines and may snap it to the previous
 * sprinkler. It then either filters the found objects and stops, or moves every block and
 * recomputes the coverage split and shadows in a fixed order. IsUnderSoffit, read from the new
 * position, decides the deflector height, how the in-room coverage is clipped, and whether mesh
 * shadow is computed.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using GardaVik;
using Design_Assistant.ShadowRuleApp;
using static Design_Assistant.ShadowRuleApp.DeterminePolylineBounds;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Autodesk.AutoCAD.EditorInput;
using GardaVik.Objects;

namespace Design_Assistant.Sprinkler;

public class PendentSprinkler : AbstractSprinkler
{
    /// <summary>
    /// Set only by the constructor. When true, DividePCA clips the in-room coverage to the whole
    /// room even under a soffit.
    /// </summary>
    bool IsCelingPocketApplicable {  get; set; } 

    /// <summary>
    ///  Set Movement boundaries for Pendent. <br />
    ///  If pendent is under Base soffit, than only the base soffit is its boundary, if pendent is under celing pocket soffit than its boundary is
    ///  celing pocket soffit. 
    /// </summary>
    public override bool SetMovementBoundaries(WallsAndSoffits wallsAndSoffit, Point3d? sidewallPosition = null)
    {
        // Each branch stores the boundaries before Position, because tuple deconstruction assigns
        // left to right, so the Position setter clamps against the new outlines. A given sidewall
        // position takes priority over every other choice.
        if (sidewallPosition != null)
            (_allowedMovementBoundaries, Position) = ForPendentBaseSoffit(wallsAndSoffit, sidewallPosition.Value);
        else if (wallsAndSoffit.CeilingPocketRule.Apply)
            (_allowedMovementBoundaries, Position) = ForCeilingPocket(wallsAndSoffit);
        else if (wallsAndSoffit.SoffitStructures.Count > 0)
        {
            PromptKeywordOptions pKeyOpts = new("\nHow to move sprinkler:");
            pKeyOpts.Keywords.Add("under Soffit");
            pKeyOpts.Keywords.Add("Free movement");
            // Set a default keyword
            pKeyOpts.Keywords.Default = "Free movement";

            PromptResult pKeyRes =
            Application.DocumentManager.MdiActiveDocument.Editor.GetKeywords(pKeyOpts);

            // A cancelled or failed prompt returns false and leaves the boundaries and position
            // unchanged.
            if (pKeyRes.Status != PromptStatus.OK)
                return false;

            // A keyword of several words answers with its first word, as "Create soffit polyline"
            // answers "Create".
            if (pKeyRes.StringResult == "under")
                (_allowedMovementBoundaries, Position) = ForCeilingPocket(wallsAndSoffit);
            else
                (_allowedMovementBoundaries, Position) = ForPendent(wallsAndSoffit);

        }
        else
            (_allowedMovementBoundaries, Position) = ForPendent(wallsAndSoffit);

        return true;
    }

    /// <summary>
    /// Outlines the head may stay within. While null, MoveSprinklerInAllowedBounds leaves any point
    /// as it is.
    /// </summary>
    List<Polyline> _allowedMovementBoundaries { get; set; }
    /// <summary>
    /// Constructor for Pendent sprinkler
    /// </summary>
    /// <param name="WallPolyline">Whole room Polyline</param>
    /// <param name="soffitStructures">list of soffit structures withing room polyline</param>
    public PendentSprinkler(Polyline WallPolyline, List<SoffitStructure> soffitStructures, bool isCeilingPocketApplicable, bool isSmallRoom)
    {
        SprinklerType = InputData.SprinklerType;
        Coverage = InputData.PendentCoverage;
        Spacing = InputData.PendentSpacing;
        MaxShadow = InputData.MaxShadow;
        PCA = new(InputData.Unit, SprinklerType, SprinklerOrientation.Pendent, Spacing, "dontConsider", Coverage, "dontConsider");
        // A small room widens the coverage area once, here; RotateExtendedPCAforSmallRoom later
        // turns that widened area.
        if (isSmallRoom)
            PCA.ExtendPCAforSmallRoomPendent();
        this.WallPolyline = WallPolyline;
        SoffitStructures = soffitStructures;
        IsCelingPocketApplicable = isCeilingPocketApplicable;

        OrdinaryBlockRef = new(Point3d.Origin, InputData.PendentBlock.OrdinaryBlock);
        OrdinaryBlockRef.ScaleFactors = new(InputData.BlockScale);

        // Without an intermediate block both fields hold the same reference, so the scale and
        // position set on one apply to the other.
        if (InputData.PendentBlock.IntermidiateBlock != ObjectId.Null)
            IntermidiateBlockRef = new(Point3d.Origin, InputData.PendentBlock.IntermidiateBlock);
        else
            IntermidiateBlockRef = OrdinaryBlockRef;

        IntermidiateBlockRef.ScaleFactors = new(InputData.BlockScale);

        // The ordinary block is shown first; the Position setter switches to the intermediate
        // block when objects remain from an earlier call.
        BlockRef = OrdinaryBlockRef;

        // Read once here; nothing else in this class sets it.
        ShouldNotReduceApplicable = ShouldNotReduce.ShouldNotReduceApplicable;

        // Built once from the wall outline and only cloned afterwards, because BooleanOperation
        // changes the region passed to it.
        _wallRegion = WallPolyline.ToRegion();
    }

    public void RotateExtendedPCAforSmallRoom(string direction)
    {
        // Any direction other than "R" turns the head +90°. The coverage area turns by the quarter
        // turn and the block takes its total, so that the symbol matches the area.
        if (direction == "R")
            PCA.Rotation = -Math.PI / 2;
        else
            PCA.Rotation = Math.PI / 2;
        // Sets an absolute angle, not an added one: "R" gives -π/2, so calling twice with the same
        // direction leaves the head where it was.
        BlockRef.Rotation = PCA.Rotation;
    }

    /// <summary>
    /// Sets an absolute angle in radians on the coverage area and on the block currently shown.
    /// </summary>
    public void Rotate(double rotation)
    {
        PCA.Rotation = rotation;
        BlockRef.Rotation = rotation;
    }

    public override Point3d Position
    {
        get => BlockRef.Position; 
        set
        {
            // The aligner works on the already clamped point.
            var positionInAllowedBound = MoveSprinklerInAllowedBounds(value);

            if (_previousSprinklerAlignment != null)
                positionInAllowedBound = _previousSprinklerAlignment.GetAlignment(positionInAllowedBound);

            var zonesCovered = new List<INSVObject>();
            // When objects are found the head does not move. The list is narrowed to obstacles, to
            // objects without an intermediate region, and to objects whose intermediate region
            // holds the block's current position, and then the setter returns.
            var objectfound = CalculateObjectZones(positionInAllowedBound);
            if (objectfound)
            {
                foreach (var nsvObj in NSVObjects)
                {
                    if (nsvObj.ObjectType == PelnoFen.Enums.BRAVOTRAObjects.ObjectType.Obstacle)
                    {
                        zonesCovered.Add(nsvObj);
                        continue;
                    }
                    if (nsvObj.Zone.IntermediateRegion == null)
                    {
                        zonesCovered.Add(nsvObj);
                        continue;
                    }

                    if (nsvObj.Zone.IntermediateRegion.IsPointInside(BlockRef.Position))
                    {
                        zonesCovered.Add(nsvObj);
                        continue;
                    }
                }

                NSVObjects = zonesCovered;
                return;
            }



            // Any objects left from an earlier call select the intermediate block.
            if (NSVObjects is { Count: > 0 })
                BlockRef = IntermidiateBlockRef;
            else
                BlockRef = OrdinaryBlockRef;

            // All three references get the point, so a later switch of BlockRef shows the block in
            // the right place.
            BlockRef.Position = positionInAllowedBound;
            IntermidiateBlockRef.Position = positionInAllowedBound;
            OrdinaryBlockRef.Position = positionInAllowedBound;
            // Must follow the block move, because IsUnderSoffit reads Position, which is the
            // block's position.
            SetDeflectorHeight();

            PCA.Position = positionInAllowedBound;
            // The shadow steps below read InRoomPCA and OutOfRoomPCA, so the split must come
            // first.
            DividePCA();
            if (!IsUnderSoffit)
            {
                GetMeshAndPCAIntersection(true);
                FindMeshShadow();
                FindUncoverdRegion();
            }
            else
            {
                // Under a soffit the mesh is not considered. The old regions are disposed and
                // replaced by empty ones, so the later steps still find valid regions.
                UncoveredArea.Dispose();
                MeshShadow.Dispose();
                UncoveredArea = new Region();
                MeshShadow = new Region();
            }
            FindWallShadow();
            FindShadowlessRegion();
            SetTotalShadowAndShadowInfo();
            FindCoveredRegion();
        }
    }


    /// <summary>
    /// For sidewall, we set deflectorToCelling using DeflectorToCeiling property in Sprinkler class. 
    /// For pendent, the method sets the value of DeflectorToCeiling based on IsUnderSoffit
    /// </summary>
    void SetDeflectorHeight()
    {
        // Soffit height under a soffit, ceiling height elsewhere.
        if (IsUnderSoffit)
            DeflectorToCeiling = InputData.SoffitHeight;
        else
            DeflectorToCeiling = InputData.CeilingHeight;
    }

    /// <summary>
    /// True when the block position lies inside the complete outline of any soffit; false when
    /// there are no soffits.
    /// </summary>
    public override bool IsUnderSoffit
    {
        get
        {
            foreach (var soffitStruct in SoffitStructures)
            {
                if (soffitStruct.CompletePolyline.IsPointInside(Position))
                    return true;
            }
            return false;
        }
    }



    public bool ShouldNotReduceApplicable {  get; private set; }


    /// <summary>
    /// Divide pendent PCA in two part, one part always covered and other covered on basis of some condition
    /// </summary>
    protected override void DividePCA()
    {
        // Old regions are disposed before being replaced by fresh copies of the coverage area, so
        // each call starts from the full area.
        InRoomPCA.Dispose();
        InRoomPCA = PCA.Region.Clone() as Region;

        OutOfRoomPCA.Dispose();
        OutOfRoomPCA = PCA.Region.Clone() as Region;

        // Example: a head under a soffit, with no ceiling pocket and ShouldNotReduce off, has its
        // in-room coverage clipped to the soffits. Every other case clips it to the room.
        if (IsCelingPocketApplicable || !IsUnderSoffit || ShouldNotReduceApplicable)

        {
            using (var wallRegionClone = _wallRegion.Clone() as Region)
            {
                InRoomPCA.BooleanOperation(BooleanOperationType.BoolIntersect, wallRegionClone);
            }
        }
        else
        {
            // Union of all soffit regions, built from clones so each soffit's own region stays
            // intact; it is disposed once used.
            Region soffitUnion = new();
            foreach (var structure in SoffitStructures)
            {
                using var soffitRegionClone = structure.Region.Clone() as Region;
                soffitUnion.BooleanOperation(BooleanOperationType.BoolUnite, soffitRegionClone);
            }

            InRoomPCA.BooleanOperation(BooleanOperationType.BoolIntersect, soffitUnion);
            soffitUnion.Dispose();
        }

        // Out-of-room coverage is the part outside the room in both cases.
        using (var wallRegionClone = _wallRegion.Clone() as Region)
        {
            OutOfRoomPCA.BooleanOperation(BooleanOperationType.BoolSubtract, wallRegionClone);
        }
    }

    protected override Point3d MoveSprinklerInAllowedBounds(Point3d curserPoint)
    {
        if (_allowedMovementBoundaries == null)
            return curserPoint;

        foreach (var bound in _allowedMovementBoundaries)
        {
            if (bound.IsPointInside(curserPoint))
                return curserPoint;
        }

        // The point is outside every boundary, so the boundary that holds the current block is
        // used, which keeps the head in the region it is already in.
        foreach (var boundry in _allowedMovementBoundaries)
        {
            if (boundry.IsPointInside(BlockRef.Position))
            {
                // A ray from the cursor through the closest point, walked for exactly their
                // distance, ends at that closest point: for cursor (10,0) and closest (6,0),
                // distance 4 gives (6,0).
                var closestPoint = boundry.GetClosestPointTo(curserPoint, false);
                using var ray = new Ray();
                ray.BasePoint = curserPoint;
                ray.SecondPoint = closestPoint;
                var distance = curserPoint.DistanceTo(closestPoint);
                return ray.GetPointAtDist(distance);
            }
        }

        // If the head is in no boundary, the first one is used; an empty list throws.
        if (_allowedMovementBoundaries.Count > 0)
        {
            var closestPoint = _allowedMovementBoundaries[0].GetClosestPointTo(curserPoint, false);
            using var ray = new Ray();
            ray.BasePoint = curserPoint;
            ray.SecondPoint = closestPoint;
            var distance = curserPoint.DistanceTo(closestPoint);
            return ray.GetPointAtDist(distance);
        }
        else
            throw new Exception("no walls exist");
    }

    protected override void ChangeLegend()
    {
    }
}
