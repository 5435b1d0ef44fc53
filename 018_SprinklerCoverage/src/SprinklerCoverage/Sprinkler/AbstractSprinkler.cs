/*
 * Base type for a sprinkler's coverage geometry, holding the regions derived from its wall outline
 * and its potential coverage area. SetPreviouslyCoveredArea reads existing layout hatches to find
 * coverage already present in the room. FindUncoverdRegion subtracts that coverage from the wall
 * region, and FindShadowlessRegion subtracts the wall shadow from the PCA region. Protected
 * setters leave the derived regions to this class and its subclasses, and Dispose releases the
 * objects the instance holds.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using PotentialCoverageArea;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using PelnoFen;
using System;

namespace SprinklerCoverage.Sprinkler;

public abstract class AbstractSprinkler : IDisposable
{
    public abstract Point3d Position { get; set; }
    public double Spacing;
    public double Coverage;
    protected Region PreviouslyCovered;
    public Polyline WallPolyline;
    public Region CoveredArea;
    public Region UncoveredArea;
    public BlockReference BlockRef { get; protected set; }
    public PelnoFen.Enums.SprinklerType SprinklerType { get; protected set; }
    public double DeflectorToCeiling { get; set; }
    public Region InRoomPCA { get; protected set; }
    public Region OutOfRoomPCA { get; protected set; }
    public Region WallShadow { get; protected set; }
    public Region ShadowlessRegion { get; protected set; }
    public PCA PCA { get; protected set; }

    public DBText ShadowInfo { get; protected set; }

    /// <summary>
    /// Works on clones of PCA.Region and WallShadow, so both inputs stay unchanged; PCA and
    /// WallShadow must be set before this call.
    /// </summary>
    protected void FindShadowlessRegion()
    {
        var cloneInRoomPCA = PCA.Region.Clone() as Region;
        cloneInRoomPCA.BooleanOperation(
            BooleanOperationType.BoolSubtract,
            WallShadow.Clone() as Region);

        ShadowlessRegion = cloneInRoomPCA;
    }

    /// <summary>
    /// Starts from a fresh region of WallPolyline and subtracts a clone of PreviouslyCovered, so
    /// the stored coverage can be reused. SetPreviouslyCoveredArea must run first for the
    /// subtraction to apply.
    /// </summary>
    protected void FindUncoverdRegion()
    {
        UncoveredArea = null;
        Region unCoveredRegion = WallPolyline.ToRegion();
        // With no previously covered area the result stays the whole wall region.
        if (PreviouslyCovered != default)
        {
            unCoveredRegion.BooleanOperation(
                BooleanOperationType.BoolSubtract,
                PreviouslyCovered.Clone() as Region);
        }

        UncoveredArea = unCoveredRegion;
    }

    /// <summary>
    /// Finds the first hatch on BRAVOTRALayout that overlaps the wall polyline and stores that
    /// overlap as PreviouslyCovered. Only the first overlapping hatch is kept, and the transaction
    /// is always aborted because nothing is written.
    /// </summary>
    public void SetPreviouslyCoveredArea()
    {
        using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
        {
            try
            {
                SelectionFilter filter = new SelectionFilter(new TypedValue[] {
                                                    new TypedValue((int)DxfCode.Start,"HATCH"),
                                                    new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout")
                                                            });
                PromptSelectionResult result = Application.DocumentManager
                    .MdiActiveDocument
                    .Editor
                    .SelectAll(filter);

                if (result.Status != PromptStatus.OK)
                    return;

                if (result.Value.Count > 0)
                {
                    // The wall region is built once and cloned per hatch, because BoolIntersect
                    // changes the region it is called on.
                    var wallRegion = WallPolyline.ToRegion();
                    foreach (ObjectId id in result.Value.GetObjectIds())
                    {
                        if (tr.GetObject(id, OpenMode.ForRead) is Hatch hatch)
                        {
                            // The hatch is cloned before conversion, so the database object opened
                            // for read is never modified.
                            Region hatchToRegion = HatchToRegion(hatch.Clone() as Hatch);
                            var overlap = wallRegion.Clone() as Region;
                            overlap.BooleanOperation(
                                BooleanOperationType.BoolIntersect,
                                hatchToRegion
                                );
                            // A zero area means no overlap, and the first positive overlap ends
                            // the search.
                            if (overlap.Area > 0)
                            {
                                PreviouslyCovered = overlap;
                                tr.Abort();
                                return;
                            }
                        }
                    }
                    ;
                }
                tr.Abort();
                return;
            }
            catch
            {
                // Any error inside the try, including one from the boolean operations, surfaces as
                // this single generic exception.
                throw new System.Exception("PreviousColouredRegion exception");
            }
        }
    }

    /// <summary>
    /// Converts the boundary curves to regions and disposes the curves. It then unites each further
    /// region into the first and disposes it once merged. Example: a boundary yielding three
    /// regions returns the first region grown by the other two.
    /// </summary>
    private static Region HatchToRegion(Hatch hatch)
    {
        var boundary = Gile.AutoCAD.R20.Geometry.HatchExtension.GetBoundary(hatch);
        var curves = new DBObjectCollection();
        boundary.ForEach(c => curves.Add(c));
        var regs = Region.CreateFromCurves(curves);
        boundary.ForEach(c => c.Dispose());
        var reg = (Region)regs[0];

        if (1 < regs.Count)
        {
            for (int i = 1; i < regs.Count; i++)
            {
                reg.BooleanOperation(
                    BooleanOperationType.BoolUnite,
                    (Region)regs[i]);
                regs[i].Dispose();
            }
        }
        return reg;
    }

    /// <summary>
    /// Virtual so subclasses can release extra objects. Each member is null-checked, so a partly
    /// built instance can still be disposed.
    /// </summary>
    public virtual void Dispose()
    {
        CoveredArea?.Dispose();
        ShadowInfo?.Dispose();
        BlockRef?.Dispose();
        PreviouslyCovered?.Dispose();
        InRoomPCA?.Dispose();
        OutOfRoomPCA?.Dispose();
        UncoveredArea?.Dispose();
        WallShadow?.Dispose();
        ShadowlessRegion?.Dispose();
    }
}
