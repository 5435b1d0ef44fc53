/*
 * Models a sidewall sprinkler that slides along a single boundary line and keeps its block,
 * coverage area and shadows in step with its position. The constructor builds the block references
 * and coverage area from InputData before applying the rotation, since the rotation setter writes
 * to all of them. SetMovementBoundaries fixes the boundary and start position. Each Position
 * assignment snaps the point to that boundary, may align it with the previous sprinkler and snap
 * it again, then either narrows the found objects or moves the blocks and recomputes the coverage
 * split, mesh intersection and shadows. Align turns on alignment for later moves.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Design_Assistant.ShadowRuleApp;
using PelnoFen.Enums;
using NSVLibUtils;
using System;
using System.Collections.Generic;

using Autodesk.AutoCAD.Geometry;
using GardaVik;
using GardaVik.Objects;

namespace Design_Assistant.Sprinkler;

public class SidewallSprinkler : AbstractSprinkler
{
    /// <summary>
    /// Null until SetMovementBoundaries runs; while null, positions are taken as given.
    /// </summary>
    public Polyline _allowedMovementBoundary;
    bool _useModifeidBaseSoffit;


    /// <summary>
    /// SidwallSprinkler constructor 
    /// </summary>
    /// <param name="WallPolyline">Whole room Polyline</param>
    /// <param name="soffitStructures">list of soffit structures withing room polyline</param>
    /// <param name="baseLine">baseline of sidewall sprinkler</param>
    public SidewallSprinkler(double rotation , Polyline WallPolyline, List<SoffitStructure> soffitStructures, Line baseLine)
    {
        SprinklerType = InputData.SprinklerType;
        Coverage = InputData.SidewallCoverage;
        Spacing = InputData.SidewallSpacing;

        OrdinaryBlockRef = new(Point3d.Origin, InputData.SidewallBlock.OrdinaryBlock);
        OrdinaryBlockRef.ScaleFactors = new(InputData.BlockScale);

        // Without an intermediate block both fields point to one reference, so the scale, rotation
        // and position set on either apply to both.
        if (InputData.SidewallBlock.IntermidiateBlock != ObjectId.Null)
            IntermidiateBlockRef = new(Point3d.Origin, InputData.SidewallBlock.IntermidiateBlock);
        else
            IntermidiateBlockRef = OrdinaryBlockRef;

        IntermidiateBlockRef.ScaleFactors = new(InputData.BlockScale);
        BlockRef = OrdinaryBlockRef;

        PCA = new PotentialCoverageArea.PCA(InputData.Unit, InputData.SprinklerType, SprinklerOrientation.Sidewall,"dontConsider",Spacing, "dontConsider", Coverage);

        // Must come after the block references and PCA exist, because the setter writes to each of
        // them.
        _rotation = rotation;
        MaxShadow = InputData.MaxShadow;
        DeflectorToCeiling = InputData.DeflectorToCeiling;
        this.WallPolyline = WallPolyline;
        SoffitStructures = soffitStructures;
        _wallRegion = WallPolyline.ToRegion();
    }


    /// <summary>
    /// Write-only: it pushes one angle to every block reference and to the coverage area so they
    /// never differ.
    /// </summary>
    double _rotation
    {
        set
        {
            BlockRef.Rotation = value;
            IntermidiateBlockRef.Rotation = value;
            OrdinaryBlockRef.Rotation = value;
            PCA.Rotation = value;
        }
    }



    /// <summary>
    ///  Sidewall must be in outside of soffit structure, so under soffit condition is always false.
    /// </summary>
    public override bool IsUnderSoffit => false;

    /// <summary>
    /// Set sprinkler to be moveInboundary and change PCA, reduced PCA and shadow of sprinkler
    /// </summary>
    public override Point3d Position
    {

        get => BlockRef.Position;
        set
        {
            // The point is snapped, aligned, then snapped again, so an aligned point that left the
            // boundary is put back on it.
            var positionInAllowedBound = MoveSprinklerInAllowedBounds(value);
            if (_previousSprinklerAlignment != null)
                positionInAllowedBound = _previousSprinklerAlignment.GetAlignment(positionInAllowedBound);

            positionInAllowedBound = MoveSprinklerInAllowedBounds(positionInAllowedBound);

            var zonesCovered = new List<INSVObject>();
            var objectfound = CalculateObjectZones(positionInAllowedBound);
            // When objects are found, the list is only narrowed and the setter returns without
            // moving the head.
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

            if (NSVObjects is { Count: > 0 })
                BlockRef = IntermidiateBlockRef;
            else
                BlockRef = OrdinaryBlockRef;

            // Exact comparison: if the shown block already sits at the point, the regions are left
            // as they are.
            if (BlockRef.Position == positionInAllowedBound) return;

            BlockRef.Position = positionInAllowedBound;

            OrdinaryBlockRef.Position = positionInAllowedBound;
            IntermidiateBlockRef.Position = positionInAllowedBound;

            PCA.Position = positionInAllowedBound;
            DividePCA();

            GetMeshAndPCAIntersection(false);

            // Wall shadow comes before mesh shadow here, and the uncovered region is computed
            // after both.
            FindWallShadow();
            FindShadowlessRegion();
            FindMeshShadow();
            FindUncoverdRegion();
            SetTotalShadowAndShadowInfo();
            FindCoveredRegion();

        }
    }

    public override void Align()
    {
        // Later Position assignments pass the point through this aligner before the final snap.
        _previousSprinklerAlignment = new PreivousSidewallSprinklerAligner();
    }

    /// <summary>
    /// Divide sidewall PCA in two either inRoom or out of room
    /// </summary>
    protected override void DividePCA()
    {
        // Both halves start from fresh clones of the coverage area: the inside part is clipped to
        // the room and the outside part has the room removed. Clones keep _wallRegion intact
        // through BooleanOperation.
        InRoomPCA.Dispose();
        InRoomPCA = PCA.Region.Clone() as Region;
        using (var wallRegionClone = _wallRegion.Clone() as Region)
            InRoomPCA.BooleanOperation(BooleanOperationType.BoolIntersect, wallRegionClone);

        OutOfRoomPCA.Dispose();
        OutOfRoomPCA = PCA.Region.Clone() as Region;
        using (var wallRegionClone = _wallRegion.Clone() as Region)
            OutOfRoomPCA.BooleanOperation(BooleanOperationType.BoolSubtract, wallRegionClone);

    }


    public bool UseModifiedBaseSoffit { 
        get
        {
            return _useModifeidBaseSoffit;
        }
        set
        {
            // Only true is passed on to the PCA; setting false changes the field but leaves the
            // PCA as it was.
            _useModifeidBaseSoffit = value;
            if(value)
                PCA.ModifySidewallPCAForBase = value;
        }
    }


    /// <summary>
    /// Set movement boundaries for sidewall sprinkler
    /// </summary>
    /// <returns>boolean value indicating success of method</returns>
    public override bool SetMovementBoundaries(WallsAndSoffits wallsAndSoffit, Point3d? position = null)
    {
        // The boundary is assigned before Position, so the setter snaps the start point to the new
        // boundary. Any failure is rethrown as one generic exception.
        try
        {
            (_allowedMovementBoundary,Position) = DeterminePolylineBounds.ForSidewall(wallsAndSoffit);
            return true;
        }
        catch (Exception)
        {
            throw new Exception("Error in setting movement boundaries for sidewall sprinkler");
        }

    }

    protected override Point3d MoveSprinklerInAllowedBounds(Point3d cursorPoint)
    {
        if (_allowedMovementBoundary == null)
            return cursorPoint;

        // The result always lies on the boundary polyline itself, with no extension, so even a
        // point inside the outline is moved onto it.
        return _allowedMovementBoundary.GetClosestPointTo(cursorPoint, false);
    }

    protected override void ChangeLegend()
    {
    }
}
