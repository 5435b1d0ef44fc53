/*
 * Reads the sprinkler blocks that belong to a room once and keeps, for each, its position,
 * coverage region, under-soffit flag, orientation and a type-based distance. It then checks one
 * sprinkler (sidewall or pendent) against that list and returns yellow circles with "CS" text for
 * each sprinkler flagged in a pair. A pair is skipped when the straight segment between the two
 * positions crosses the room wall or soffit outlines more often than its case allows. Otherwise it
 * is flagged when one position falls inside the other's region or the gap is within a cooling
 * distance. The constructor must run first; the list is a snapshot and is not refreshed when
 * blocks change, and the returned entities are not added to the database.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;  // For DBObject, Polyline, MText, etc.
using Autodesk.AutoCAD.EditorInput;       // For prompting and user input
using Autodesk.AutoCAD.ApplicationServices;  // For Document, Editor, Application
using Autodesk.AutoCAD.Runtime;               // For accessing command context
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using PotentialCoverageArea;
using Point3d = Autodesk.AutoCAD.Geometry.Point3d;

namespace Design_Assistant
{
    public class ColdSoldering
    {
        /// <summary>
        /// Mark circle radius: 150 times the block scale, or 10 when the scale is zero; a scale of
        /// 2 gives 300.
        /// </summary>
        double _radius;
        /// <summary>
        /// The VIEWSIZE value taken once at construction, so "CS" text is sized for the zoom at
        /// that moment rather than at draw time.
        /// </summary>
        double _viewHeight;
        Polyline _wallPolyline;
        /// <summary>
        /// One entry per readable sprinkler block, in this order: position, coverage area,
        /// under-soffit flag, orientation, cooling distance in drawing units.
        /// </summary>
        List<(Point3d, PCA, bool, SprinklerOrientation, double)> _otherSprinklers = new List<(Point3d, PCA, bool, SprinklerOrientation, double)>();
        /// <summary>
        /// Outlines of every soffit in the room; segments crossing them count as blocked, together
        /// with wall crossings.
        /// </summary>
        List<Polyline> _SoffitPolylines = new List<Polyline>();
        /// <summary>
        /// When no ids are supplied, the blocks to check are gathered from the active document for
        /// the room's wall polyline.
        /// </summary>
        public ColdSoldering(WallsAndSoffits wallsAndSoffits, ObjectIdCollection totalBlockRefIds = null)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            _radius = InputData.BlockScale != 0 ? InputData.BlockScale * 150 : 10;
            _wallPolyline = wallsAndSoffits.RoomWalls.Polyline;
            foreach (SoffitStructure soffitStructure in wallsAndSoffits.SoffitStructures)
            {
                _SoffitPolylines.Add(soffitStructure.SoffitPolyline);
            }
            // The system variable comes back as an object holding a double, hence the cast.
            _viewHeight = (double)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("viewsize");
            if (totalBlockRefIds == null)
            {
                totalBlockRefIds = new BlocksToWatchout(doc, wallsAndSoffits.RoomWalls.Polyline).BlockRefIdCollection;
            }
            // Objects are only opened for read, so nothing has to be committed before the
            // transaction is disposed.
            using (Transaction tr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()) // Start the transaction
            {
                foreach (ObjectId objectId in totalBlockRefIds)
                {
                    BlockReference currentSprinkler = tr.GetObject(objectId, OpenMode.ForRead) as BlockReference; // Access the block reference
                    // A missing or unparsable orientation or deflector skips that block only.
                    // The other sprinklers are still read.
                    if (!System.Enum.TryParse(XDataUtil.ReadXData(tr, objectId, "Layout App", "orientation"), out SprinklerOrientation orientation)) { continue; }
                    // Unlike orientation and deflector, a missing or unparsable type throws and
                    // stops the whole constructor.
                    if (!System.Enum.TryParse(XDataUtil.ReadXData(tr, objectId, "Layout App", "type"), out SprinklerType sprinklerType))
                    {
                        throw new System.Exception("sprinkler type not set in xData");
                    }
                    // The deflector value only decides whether the block is kept; it is not
                    // stored.
                    if (!double.TryParse(XDataUtil.ReadXData(tr, objectId, "Layout App", "deflector"), out double deflector)) { continue; }
                    string spacing = XDataUtil.ReadXData(tr, objectId, "Layout App", "spacing");
                    string coverage = XDataUtil.ReadXData(tr, objectId, "Layout App", "coverage");
                    // The same spacing and coverage strings are passed for both paired arguments
                    // of the coverage area.
                    PCA pCA = new PCA(InputData.Unit, sprinklerType, orientation, spacing, spacing, coverage, coverage);
                    pCA.Position = currentSprinkler.Position;
                    bool undersoffit = false;
                    // Only sidewall blocks need a rotation, and a missing one throws; other
                    // orientations read the under-soffit flag instead.
                    if (orientation == SprinklerOrientation.Sidewall)
                    {
                        if (!double.TryParse(XDataUtil.ReadXData(tr, objectId, "Layout App", "rotation"), out double rotation))
                        {
                            throw new System.Exception("sprinkler rotation not set in xData");
                        }
                        pCA.Rotation = rotation;
                    }
                    else
                    {
                        // Only the exact text "True" counts; any other value or no value leaves
                        // the flag false.
                        undersoffit = XDataUtil.ReadXData(tr, objectId, "Layout App", "undersoffit") == "True";
                        pCA.Position = currentSprinkler.Position;
                    }
                    // ESFR gets 6, CMSA and ELO get 8, every other type 0; then metric multiplies
                    // by 300 and imperial by 12, so a metric CMSA stores 2400 and an imperial ESFR
                    // 72.
                    int coolingDistance = 0;
                    switch (sprinklerType)
                    {
                        case SprinklerType.ESFR:
                            coolingDistance = 6;
                            break;
                        case SprinklerType.CMSA:
                        case SprinklerType.ELO:
                            coolingDistance = 8;
                            break;
                    }
                    if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
                    {
                        coolingDistance *= 300;
                    }
                    else
                    {
                        coolingDistance *= 12;
                    }
                    _otherSprinklers.Add((currentSprinkler.Position, pCA, undersoffit, orientation, coolingDistance));
                }
            }
        }
        /// <summary>
        /// Returns the marks for a sidewall sprinkler being placed; an empty list means no pair was
        /// flagged.
        /// </summary>
        public List<Entity> GetSprinklersThatCoolSprinklerToJigSideWall(Sprinkler.SidewallSprinkler currentSprinkler)
        {
            List<Entity> addedEntities = new List<Entity>();
            // Here ELO maps to 0 rather than 8, so for an ELO current sprinkler the axis-aligned
            // test below, which needs a length below 0, never passes.
            int coolingDistance = 0;
            switch (currentSprinkler.SprinklerType)
            {
                case SprinklerType.ESFR:
                    coolingDistance = 6;
                    break;
                case SprinklerType.CMSA:
                    coolingDistance = 8;
                    break;
                case SprinklerType.ELO:
                    coolingDistance = 0;
                    break;
            }
            if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
            {
                coolingDistance *= 300;
            }
            else
            {
                coolingDistance *= 12;
            }
            // Keeps the region and distance branches from marking the current sprinkler more than
            // once; the axis-aligned branch does not consult it.
            bool coldSolderingMarkOnSprinkler = false;
            // The start stays on the current sprinkler and only the end moves, so Length and Delta
            // always describe the current pair.
            Line lineBetweenPoints = new Line(currentSprinkler.Position, currentSprinkler.Position);
            foreach ((Point3d position, PCA pCA, bool underSoffit, SprinklerOrientation sprinklerOrientation, double coolingDis)
                    in _otherSprinklers)
            {
                // Skips the sprinkler's own entry and every sprinkler stored as under a soffit.
                if (position == currentSprinkler.Position || underSoffit) continue;
                lineBetweenPoints.EndPoint = position;
                // A fresh collection per pair; wall and soffit crossings accumulate together.
                Point3dCollection intersectionPoints = new Point3dCollection();
                lineBetweenPoints.IntersectWith(_wallPolyline, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);
                foreach (Polyline soffitPolyline in _SoffitPolylines)
                {
                    lineBetweenPoints.IntersectWith(soffitPolyline, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);
                }
                // Up to two crossings in total still count as a clear line; three or more rule the
                // pair out.
                if (intersectionPoints.Count > 2) continue;
                // Under-soffit entries were already skipped, so this applies to every pendent
                // neighbour reaching this point.
                if (sprinklerOrientation == SprinklerOrientation.Pendent && !underSoffit)
                {
                    // The pendent neighbour is marked when it lies inside the current sprinkler's
                    // coverage region.
                    if (Check.IsPointInside(currentSprinkler.PCA.Region, position))
                    {
                        (Circle cs, DBText csMark) = DrawCSCircle(position);
                        addedEntities.Add(cs);
                        addedEntities.Add(csMark);
                    }
                    // The current sprinkler is marked when it lies within the neighbour's stored
                    // cooling distance, inclusive.
                    if (!coldSolderingMarkOnSprinkler && lineBetweenPoints.Length <= coolingDis)
                    {
                        (Circle cs, DBText csMark) = DrawCSCircle(currentSprinkler.Position);
                        addedEntities.Add(cs);
                        addedEntities.Add(csMark);
                        coldSolderingMarkOnSprinkler = true;
                    }
                    continue;
                }
                // Exact zero comparison, so only pairs sharing an X or a Y value take this branch;
                // any small offset goes to the region tests.
                if ((lineBetweenPoints.Delta.X == 0) || (lineBetweenPoints.Delta.Y == 0))
                {
                    //vertical or horizontal
                    //add cs mark to both sprinkler
                    if (lineBetweenPoints.Length < coolingDistance)
                    {
                        (Circle currentCS, DBText currentCSMark) = DrawCSCircle(currentSprinkler.Position);
                        (Circle otherCS, DBText otherCSMark) = DrawCSCircle(position);
                        addedEntities.Add(currentCS);
                        addedEntities.Add(currentCSMark);
                        addedEntities.Add(otherCS);
                        addedEntities.Add(otherCSMark);
                    }
                }
                else//x axis is not aligned
                {
                    //first checking other sprinkler to see if it will get cooled when first sprinkler activates
                    //then checking first sprinkler to see if it will get cooled when other sprinkler activates
                    if (Check.IsPointInside(currentSprinkler.ShadowlessRegion, position))
                    {
                        (Circle otherCS, DBText otherCSMark) = DrawCSCircle(position);
                        addedEntities.Add(otherCS);
                        addedEntities.Add(otherCSMark);
                    }
                    if (!coldSolderingMarkOnSprinkler && Check.IsPointInside(pCA.Region, currentSprinkler.Position))
                    {
                        (Circle currentCS, DBText currentCSMark) = DrawCSCircle(currentSprinkler.Position);
                        addedEntities.Add(currentCS);
                        addedEntities.Add(currentCSMark);
                        coldSolderingMarkOnSprinkler = true;
                    }
                }
            }
            // The same position can appear more than once when several branches or neighbours flag
            // it.
            return addedEntities;
        }
        /// <summary>
        /// Returns the marks for a pendent sprinkler being placed; TY3226B and TY3226E also get 8
        /// here, before the same unit scaling.
        /// </summary>
        public List<Entity> GetSprinklersThatCoolSprinklerToJigPendent(Sprinkler.PendentSprinkler currentSprinkler)
        {
            List<Entity> addedEntities = new List<Entity>();
            int coolingDistanceDeflectorToCieling = 0;
            switch (currentSprinkler.SprinklerType)
            {
                case SprinklerType.ESFR:
                    coolingDistanceDeflectorToCieling = 6;
                    break;
                case SprinklerType.ELO:
                case SprinklerType.CMSA:
                case SprinklerType.TY3226B:
                case SprinklerType.TY3226E:
                    coolingDistanceDeflectorToCieling = 8;
                    break;
            }
            if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
            {
                coolingDistanceDeflectorToCieling *= 300;
            }
            else
            {
                coolingDistanceDeflectorToCieling *= 12;
            }
            Line lineBetweenPoints = new Line(currentSprinkler.Position, currentSprinkler.Position);
            bool coldSolderingMarkOnSprinkler = false;
            foreach ((Point3d position, PCA pCA, bool underSoffit, SprinklerOrientation sprinklerOrientation, double coolingDis) in _otherSprinklers)
            {
                // Unlike the sidewall check, under-soffit neighbours are not skipped here; which
                // ones count depends on the current sprinkler.
                if (position == currentSprinkler.Position) continue;
                lineBetweenPoints.EndPoint = position;
                Point3dCollection intersectionPoints = new Point3dCollection();
                // Only wall crossings are collected at this point; soffit crossings are added
                // later, and only when the current sprinkler is not under a soffit.
                lineBetweenPoints.IntersectWith(_wallPolyline, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);
                if (currentSprinkler.IsUnderSoffit)
                {
                    // A current sprinkler under a soffit is compared only with non-sidewall
                    // neighbours also under a soffit, and any wall crossing rules the pair out.
                    if (sprinklerOrientation != SprinklerOrientation.Sidewall && underSoffit && intersectionPoints.Count <= 0)
                    {
                        // The current sprinkler is marked when it lies within the neighbour's
                        // cooling distance, inclusive.
                        if (!coldSolderingMarkOnSprinkler && lineBetweenPoints.Length <= coolingDis)
                        {
                            (Circle cs, DBText csMark) = DrawCSCircle(currentSprinkler.Position);
                            addedEntities.Add(cs);
                            addedEntities.Add(csMark);
                            coldSolderingMarkOnSprinkler = true;
                        }
                        // The neighbour is marked when it lies within the current sprinkler's
                        // distance, inclusive.
                        if (lineBetweenPoints.Length <= coolingDistanceDeflectorToCieling)
                        {
                            (Circle cs, DBText csMark) = DrawCSCircle(position);
                            addedEntities.Add(csMark);
                            addedEntities.Add(cs);
                        }
                    }
                }
                else
                {
                    // Soffit crossings join the wall crossings so the tests below count both.
                    foreach (Polyline soffitPolyline in _SoffitPolylines)
                    {
                        lineBetweenPoints.IntersectWith(soffitPolyline, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);
                    }
                    if (sprinklerOrientation == SprinklerOrientation.Sidewall)
                    {
                        // A sidewall neighbour still counts with one crossing in total, allowing
                        // for a single wall or soffit edge between them.
                        if (intersectionPoints.Count <= 1)
                        {
                            // The current sprinkler is marked when it sits inside the sidewall
                            // neighbour's coverage region.
                            if (!coldSolderingMarkOnSprinkler && Check.IsPointInside(pCA.Region, currentSprinkler.Position))
                            {
                                coldSolderingMarkOnSprinkler = true;
                                (Circle cs, DBText csMark) = DrawCSCircle(currentSprinkler.Position);
                                addedEntities.Add(cs);
                                addedEntities.Add(csMark);
                            }
                            //adding the mark on the sprinkler that is inside the field of view
                            if (lineBetweenPoints.Length < coolingDistanceDeflectorToCieling)
                            {
                                (Circle cs, DBText csMark) = DrawCSCircle(position);
                                addedEntities.Add(cs);
                                addedEntities.Add(csMark);
                            }
                        }
                    }
                    else
                    {
                        // For pendent and other non-sidewall neighbours, any crossing at all rules
                        // the pair out.
                        if (intersectionPoints.Count <= 0)//No wall or soffit between 
                        {
                            if (!coldSolderingMarkOnSprinkler && lineBetweenPoints.Length <= coolingDis)
                            {
                                (Circle cs, DBText csMark) = DrawCSCircle(currentSprinkler.Position);
                                addedEntities.Add(cs);
                                addedEntities.Add(csMark);
                                coldSolderingMarkOnSprinkler = true;
                            }
                            //adding the mark on the sprinkler that is inside the field of view
                            if (lineBetweenPoints.Length <= coolingDistanceDeflectorToCieling)
                            {
                                (Circle cs, DBText csMark) = DrawCSCircle(position);
                                addedEntities.Add(csMark);
                                addedEntities.Add(cs);
                            }
                        }
                    }
                }
            }
            return addedEntities;
        }

        (Circle, DBText) DrawCSCircle(Point3d position)
        {
            Circle circle = new Circle();
            circle.Radius = _radius;
            circle.Center = position;
            circle.ColorIndex = 2;
            DBText dBText = new DBText();
            dBText.TextString = "CS";
            dBText.Position = new Point3d(circle.Center.X - _viewHeight / 70, circle.Center.Y - _viewHeight / 70, 0);
            dBText.Height = _viewHeight / 70;
            return (circle, dBText);
        }
    }
}
