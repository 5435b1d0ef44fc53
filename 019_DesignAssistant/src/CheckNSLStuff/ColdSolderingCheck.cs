/*
 * Finds sprinklers that sit too close to each other and returns yellow "CS" circles with labels
 * marking them; nothing here adds them to the drawing. FindCricles chooses the pendent or sidewall
 * overload from InputData.SprinklerOrientation and then merges markers that land on the same
 * point. A pendent pair is marked when the straight line between the two crosses no room wall, and
 * no soffit outline unless both are under a soffit, and they lie within the limit. A sidewall pair
 * is marked when the two share an X or Y coordinate and lie strictly within the limit, or when one
 * lies inside the other's ShadowlessRegion. The limit comes from the sprinkler type and unit in
 * InputData.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Design_Assistant.Sprinkler;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using PelnoFen.Enums;
using Autodesk.AutoCAD.EditorInput;
using System.Xml.Linq;

namespace Design_Assistant.CheckNSLStuff
{
    class ColdSolderingCheck
    {
        /// <summary>
        /// Supplies the room wall polyline and soffit outlines that the line-of-sight tests
        /// intersect against.
        /// </summary>
        private WallsAndSoffits _wallsAndSoffit;
        private Database _db;
        public ColdSolderingCheck(WallsAndSoffits wallsAndSoffits)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            _wallsAndSoffit = wallsAndSoffits;
            _db = doc.Database;
        }
        /// <summary>
        /// Every element must be of the type that matches the current orientation, because Cast
        /// throws InvalidCastException on the first element that is not.
        /// </summary>
        public List<Entity> FindCricles(List<AbstractSprinkler> sprinklers)
        {
            List<Entity> entities = new List<Entity>();
            if (InputData.SprinklerOrientation == SprinklerOrientation.Pendent)
                entities = GetCoolingSprinklers(sprinklers.Cast<PendentSprinkler>());
            else
                entities = GetCoolingSprinklers(sprinklers.Cast<SidewallSprinkler>());

            // The merged list holds all labels first and then all circles.
            return RemoveDuplicates(entities);
        }
        /// <summary>
        /// Each pair is visited twice, as (a, b) and as (b, a), so every marker is produced at
        /// least twice and RemoveDuplicates collapses the copies.
        /// </summary>
        public List<Entity> GetCoolingSprinklers(IEnumerable<PendentSprinkler> sprinklers)
        {
            List<Entity> coolingSprinklerEntities = new();
            int coolingLimit = 0;
            // The multiplier is set by type and scaled by unit below. For example, X5 in metric
            // gives 6 × 300 = 1800, and in imperial gives 6 × 12 = 72. A type not listed keeps 0,
            // so only coincident sprinklers pass the <= test.
            switch (InputData.SprinklerType)
            {
                case SprinklerType.X5:
                    coolingLimit = 6;
                    break;
                case SprinklerType.ExtendedCoverage:
                    coolingLimit = 8;
                    break;
                case SprinklerType.CoveredArea:
                    coolingLimit = 8;
                    break;
                case SprinklerType.Mandarin:
                    coolingLimit = 8;
                    break;
                case SprinklerType.Quantum:
                    coolingLimit = 8;
                    break;
            }

            if (InputData.Unit == Unit.Metric)
                coolingLimit *= 300;
            else
                coolingLimit *= 12;

            // A single Line is reused for each sprinkler1; its start stays fixed and only its end
            // moves to each sprinkler2.
            foreach (PendentSprinkler sprinkler1 in sprinklers)
            {
                Line line = new Line(sprinkler1.Position, sprinkler1.Position);
                foreach (PendentSprinkler sprinkler2 in sprinklers)
                {
                    // This is a reference comparison, so two distinct objects at the same position
                    // are still compared with each other.
                    if (sprinkler2 == sprinkler1)
                        continue;

                    line.EndPoint = sprinkler2.Position;
                    // Wall and soffit crossings all go into this one collection, and the count
                    // below is taken over all of them.
                    Point3dCollection point3s = new Point3dCollection();

                    // Line has no intersection with walls
                    line.IntersectWith(_wallsAndSoffit.RoomWalls.Polyline, Intersect.OnBothOperands, point3s, IntPtr.Zero, IntPtr.Zero);

                    // Line has no intersection with soffit structure unless both sprinklers are under soffit.
                    if (!sprinkler1.IsUnderSoffit || !sprinkler2.IsUnderSoffit)
                    {
                        // When both sprinklers are under a soffit, soffit edges are ignored and
                        // only walls can block the pair.
                        foreach (var polyline in _wallsAndSoffit.SoffitStructures.Select(item => item.SoffitPolyline))
                            line.IntersectWith(polyline, Intersect.OnBothOperands, point3s, IntPtr.Zero, IntPtr.Zero);
                    }

                    // A single crossing of any kind is enough to exclude the pair.
                    if (point3s.Count <= 0)
                    {
                        // The two sprinklers are within CS distance.
                        if (sprinkler1.Position.DistanceTo(sprinkler2.Position) <= coolingLimit)
                        {
                            (Circle circle1, DBText text1) = DrawCSCircle(sprinkler1.Position);
                            (Circle circle2, DBText text2) = DrawCSCircle(sprinkler2.Position);
                            coolingSprinklerEntities.Add(circle1);
                            coolingSprinklerEntities.Add(text1);
                            coolingSprinklerEntities.Add(circle2);
                            coolingSprinklerEntities.Add(text2);
                        }
                    }
                }
            }
            return coolingSprinklerEntities;
        }
        /// <summary>
        /// For CoveredArea, and for any type not listed, the limit stays 0, and the strict &lt;
        /// test below then never passes on distance.
        /// </summary>
        public List<Entity> GetCoolingSprinklers(IEnumerable<SidewallSprinkler> sprinklers)
        {
            List<Entity> coolingSprinklerEntities = new();
            int coolingLimit = 0;
            switch (InputData.SprinklerType)
            {
                case SprinklerType.X5:
                    coolingLimit = 6;
                    break;
                case SprinklerType.ExtendedCoverage:
                    coolingLimit = 8;
                    break;
                case SprinklerType.CoveredArea:
                    coolingLimit = 0;
                    break;
            }

            if (InputData.Unit == Unit.Metric)
                coolingLimit *= 300;
            else
                coolingLimit *= 12;

            foreach (SidewallSprinkler sprinkler1 in sprinklers)
            {
                Line line = new Line(sprinkler1.Position, sprinkler1.Position);
                foreach (SidewallSprinkler sprinkler2 in sprinklers)
                {
                    if (sprinkler2 == sprinkler1)
                        continue;

                    line.EndPoint = sprinkler2.Position;
                    // True when the two sprinklers share an X or a Y coordinate, for example (0,0)
                    // and (0,1500). This test uses only the distance, not the crossings collected
                    // next.
                    bool perpendicular = line.Delta.X == 0 || line.Delta.Y == 0;
                    
                    Point3dCollection point3s = new Point3dCollection();

                    // Line has no intersection with walls
                    line.IntersectWith(_wallsAndSoffit.RoomWalls.Polyline, Intersect.OnBothOperands, point3s, IntPtr.Zero, IntPtr.Zero);

                    // Line intersections with soffit structures.
                    foreach (var polyline in _wallsAndSoffit.SoffitStructures.Select(item => item.SoffitPolyline))
                        line.IntersectWith(polyline, Intersect.OnBothOperands, point3s, IntPtr.Zero, IntPtr.Zero);


                    // Adding cooling sprinklers.
                    if (perpendicular)
                    {
                        // The two sprinklers are within CS distance.
                        if (sprinkler1.Position.DistanceTo(sprinkler2.Position) < coolingLimit)
                        {
                            (Circle circle1, DBText text1) = DrawCSCircle(sprinkler1.Position);
                            (Circle circle2, DBText text2) = DrawCSCircle(sprinkler2.Position);
                            coolingSprinklerEntities.Add(circle1);
                            coolingSprinklerEntities.Add(text1);
                            coolingSprinklerEntities.Add(circle2);
                            coolingSprinklerEntities.Add(text2);
                        }
                    }

                    // If ShadowlessRegion has not been defined, then there is no need for intersection check with sprinkler2.ShadowlessRegion.
                    if (sprinkler1.ShadowlessRegion is null)
                        continue;

                    // Include also the possibility of sprinkler2 being in sprinkler1's ShadowlessRegion.
                    if (point3s. Count <= 2)
                    {
                        // Up to two crossings are still allowed here. Each sprinkler is marked on
                        // its own, and only when it lies inside the other one's region.
                        if (Check.IsPointInside(sprinkler1.ShadowlessRegion, sprinkler2.Position))
                        {
                            (Circle circle1, DBText text1) = DrawCSCircle(sprinkler2.Position);
                            coolingSprinklerEntities.Add(circle1);
                            coolingSprinklerEntities.Add(text1);
                        }
                        if (Check.IsPointInside(sprinkler2.ShadowlessRegion, sprinkler1.Position))
                        {
                            (Circle circle1, DBText text1) = DrawCSCircle(sprinkler1.Position);
                            coolingSprinklerEntities.Add(circle1);
                            coolingSprinklerEntities.Add(text1);
                        }
                    }
                }
            }
            return coolingSprinklerEntities;
        }
        /// <summary>
        /// Only DBText and Circle entities are kept. Labels and circles are deduplicated
        /// separately, each by its own anchor point.
        /// </summary>
        private List<Entity> RemoveDuplicates(List<Entity> entities)
        {
            List<Entity> result = new List<Entity>();

            List<Entity> texts = entities.FindAll(entity => entity is DBText);
            List<Entity> circles = entities.FindAll(entity => entity is Circle);

            // Remove nulls
            texts = texts.Where(entity => entity != null).ToList();
            circles = circles.Where(entity => entity != null).ToList();

            texts = RemoveDuplicateENTS(texts, isText: true);
            circles = RemoveDuplicateENTS(circles);

            result.AddRange(texts);
            result.AddRange(circles);
            return result;
        }
        /// <summary>
        /// Compares every pair and nulls out each later entity that matches an earlier one, so the
        /// first occurrence survives. The null check skips entries that were already removed.
        /// </summary>
        private List<Entity> RemoveDuplicateENTS(List<Entity> entities, bool isText = false)
        {
            int count = entities.Count();
            for (int i = 0; i < count; i++)
            {
                for (int j = i + 1; j < count; j++)
                {
                    if (entities[i] == null || entities[j] == null) continue;

                    if (isText)
                    {
                        if (IsTheSamePoint(((DBText)entities[i]).Position, ((DBText)entities[j]).Position))
                            entities[j] = null;
                    }
                    else
                    {
                        if (IsTheSamePoint(((Circle)entities[i]).Center, ((Circle)entities[j]).Center))
                            entities[j] = null;
                    }

                }
            }

            return entities.Where(e=>e !=null).ToList();
        }
        /// <summary>
        /// The Tolerance is built with the same value for vector and point equality, so points
        /// count as equal within a distance of 0.0001 by default.
        /// </summary>
        public static bool IsTheSamePoint(Point3d p1, Point3d p2, double tolerance = 0.0001)
        {
            Tolerance tol = new Tolerance(tolerance, tolerance);
            return p1.DistanceTo(p2) <= tol.EqualPoint;
        }

        /// <summary>
        /// The radius is BlockScale × 150, or 5 when BlockScale is 0; a BlockScale of 2 gives 300.
        /// The label height is viewsize / 70 and it sits one height below and to the left of the
        /// centre. For example, a viewsize of 7000 gives a height of 100 and a label at centre −
        /// (100, 100).
        /// </summary>
        private (Circle,DBText) DrawCSCircle(Point3d position)
        {
            Circle circle = new Circle();
            circle.Radius = (InputData.BlockScale != 0) ? (InputData.BlockScale * 150) : 5;
            circle.Center = position;
            circle.ColorIndex = 2;

            DBText text = new DBText();
            double vsize = (double)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("viewsize");
            text.TextString = "CS";
            text.Position = new Point3d(circle.Center.X - (vsize / 70), circle.Center.Y - (vsize / 70), 0);
            text.Height = vsize/70;

            return (circle, text);
        }
    }
}
