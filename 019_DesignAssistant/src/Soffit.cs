/*
 * Models one soffit strip lying between two parallel boundary lines. The constructor builds a
 * closed four-vertex polyline and its region, and sorts the boundaries into a wall-side line and
 * soffit-side lines. It also records width, depth and either an obstruction rule or, for base
 * parts, a width limit. The two color methods are called later with a sprinkler. They set the
 * region's color index to 4, 150 or 240 from the obstruction type, the sprinkler position against
 * the allowed X/Y ranges, and the rule result or the measured distance.
 */
using NSVLibUtils;
using Design_Assistant.Sprinkler;
using System;
using System.Collections.Generic;
using System.Linq;
using StandardUtils;
using PelnoFen.Enums;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Design_Assistant
{
	public class Soffit : StandardUtils.IObstruction
	{
		/// <summary>
		/// Filled only for non-base soffits; GetDistanceTo reads items 0 and 1, so it relies on
		/// CreateSoffit having added both boundaries.
		/// </summary>
		private List<Line> _linesToCalculateDistanceFromSprinkler { get; set; } = new List<Line>();

		public Soffit()
		{

		}
        /// <summary>
        /// Set only when a color method reaches the rule-dependent branch and measures the
        /// distance.
        /// </summary>
        public double ActualDistanceToSprinkler { get; private set; }
        /// <summary>
        /// Width limit for base parts, set in CreateSoffit: 8, or 200 in metric.
        /// </summary>
        public double AllowedBaseWidth { get; set; }

        /// <summary>
        /// Boundary whose midpoint lies on the wall polyline; a new empty Line when neither
        /// boundary does.
        /// </summary>
        public Line WallBoundary { get; set; }

		/// <summary>
		/// Boundaries away from the wall: one line, or both when neither lies on the wall.
		/// </summary>
		public List<Line> SoffitBoundary { get; set; }

		public bool IsApplicable { get; set; }

        public double Depth { get; set; }

		public double Width { get; set; }
		public double Area { get; set; }
		
		public Region Region { get; set; }
		public Polyline Polyline { get; set; }

		/// <summary>
		/// Comes from Standard.GetObstructionRule; stays null for base parts, whose color paths
		/// never read it.
		/// </summary>
		public NFPAResult NFPAResult { get; private set; }
		public double AValue { get; private set; }

		public Polyline _wallPolyline { get; set; }
		/// <summary>
		/// X and Y spans of the two boundary start points; a sprinkler coordinate inside them can
		/// force index 4 for Return or Drop soffits.
		/// </summary>
		public RangeUtils.Range AllowedBoundaryX { get; private set; }

		public RangeUtils.Range AllowedBoundaryY { get; private set; }

		public ObstructionType Type { get; set; }

		/// <summary>
		/// The tuple carries (canCreateSoffit, isBase); the wall polyline is stored first because
		/// CreateSoffit tests boundary midpoints against it.
		/// </summary>
		public Soffit(Line partialBoundary1, Line partialBoundary2, ObstructionType soffitType, Autodesk.AutoCAD.ApplicationServices.Document doc, (bool, bool) canCreateSoffit, Polyline wallPolyline)
		{
			_wallPolyline = wallPolyline;
			CreateSoffit(partialBoundary1, partialBoundary2, soffitType, doc, canCreateSoffit.Item1, canCreateSoffit.Item2);
		}

		/// <summary>
		/// Returns 0 when the sprinkler projects onto the segment joining the two boundary start
		/// points. Otherwise it returns the distance to the extended boundary whose start point is
		/// nearer the sprinkler.
		/// </summary>
		private double GetDistanceTo(Point3d sprinklerPosition)
		{
			using (var line = new Line(_linesToCalculateDistanceFromSprinkler[0].StartPoint, _linesToCalculateDistanceFromSprinkler[1].StartPoint))
			{
				// Extend true projects onto the infinite line; Check.IsPointOnLine then decides
				// whether that foot falls on the segment itself.
				var closestPoint = line.GetClosestPointTo(sprinklerPosition, true);
				if (Check.IsPointOnLine(closestPoint, line))
				{
					return 0;
				}

				Line lineToUse;


				// On a tie the first boundary is used.
				if (_linesToCalculateDistanceFromSprinkler[0].StartPoint.DistanceTo(sprinklerPosition) > _linesToCalculateDistanceFromSprinkler[1].StartPoint.DistanceTo(sprinklerPosition))
				{
					lineToUse = _linesToCalculateDistanceFromSprinkler[1];
				}
				else
				{
					lineToUse = _linesToCalculateDistanceFromSprinkler[0];
				}

				// Extended again, so the distance is measured to the boundary's infinite line, not
				// clamped to its endpoints.
				Point3d knottyBoi = lineToUse.GetClosestPointTo(sprinklerPosition, true);

				double actualDistanceToSprinkler = sprinklerPosition.DistanceTo(knottyBoi);

				return actualDistanceToSprinkler;
			}
		}
		

		/// <summary>
		/// Picks a color from the type and rule, then may override it with 4 when the sidewall
		/// sprinkler sits inside an allowed range. The range checked depends on the soffit type and
		/// on whether the sprinkler is rotated near a quarter or three-quarter turn.
		/// </summary>
		public void SetSoffitColorIndexForSidewallSprinkler(AbstractSprinkler sprinkler)
		{

			switch (Type)
			{
				case ObstructionType.True:
					Region.ColorIndex = 4;
					break;

				case ObstructionType.BasePart:
                    var baseWidth = Width;
                    if (baseWidth <= AllowedBaseWidth)
					{
						Region.ColorIndex = 150;
					}
					else
					{
						Region.ColorIndex = 240;
					}
					break;

				default:
					// NotAllowed gives 150 and Allowed gives 240. Any other rule type compares the
					// measured distance with the rule's A: closer than A gives 240, otherwise 150.
					var result = NFPAResult;
					switch (result.RuleType)
					{
						case RuleType.NotAllowed:
							Region.ColorIndex = 150;
							break;
						case RuleType.Allowed:
							Region.ColorIndex = 240;
							break;
						default:
                            ActualDistanceToSprinkler = GetDistanceTo(sprinkler.Position);

                            Region.ColorIndex = ((ActualDistanceToSprinkler < result.A) ? 240 : 150);
							break;
					}
					break;
			}

            // Precondition: the sprinkler must be a SidewallSprinkler, or this cast throws
            // InvalidCastException.
            var sidewallSprinkler = (SidewallSprinkler)sprinkler;

			var rotation = sidewallSprinkler.BlockRef.Rotation;
			bool flipped = false;
			// A rotation within 0.01 radians of π/2 or 3π/2 counts as flipped. Flipping swaps
			// axes: unflipped Return uses X and Drop uses Y, flipped Drop uses X and Return uses
			// Y.
			if (Math.Abs(rotation - (Math.PI / 2)) < 0.01 || Math.Abs(rotation - (3 * Math.PI / 2)) < 0.01)
			{
				flipped = true;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryX, sprinkler.Position.X) && !flipped && Type == ObstructionType.Return)
			{
				Region.ColorIndex = 4;
				return;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryY, sprinkler.Position.Y) && !flipped && Type == ObstructionType.Drop)
			{
				Region.ColorIndex = 4;
				return;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryX, sprinkler.Position.X) && flipped && Type == ObstructionType.Drop)
			{
				Region.ColorIndex = 4;
				return;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryY, sprinkler.Position.Y) && flipped && Type == ObstructionType.Return)
			{
				Region.ColorIndex = 4;
				return;
			}

		}

		/// <summary>
		/// Stops at the first match. True type, Return within the X range, Drop within the Y range,
		/// and a wall boundary nearer than every soffit boundary all give 4. Base parts then
		/// compare Width with AllowedBaseWidth, and the rest follow the rule result as in the
		/// sidewall method.
		/// </summary>
		public void SetSoffitColorIndexForPendentSprinkler(AbstractSprinkler sprinkler)
		{
			if (Type == ObstructionType.True)
			{
				Region.ColorIndex = 4;
				return;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryX, sprinkler.Position.X) && Type == ObstructionType.Return)
			{
				Region.ColorIndex = 4;
				return;
			}

			if (RangeUtils.IsInRange(AllowedBoundaryY, sprinkler.Position.Y) && Type == ObstructionType.Drop)
			{
				Region.ColorIndex = 4;
				return;
			}

			// Only start points are compared: if every soffit-side boundary starts farther from
			// the sprinkler than the wall boundary does, the region gets 4.
			var distanceToSprinkler = sprinkler.Position.DistanceTo(WallBoundary.StartPoint);
			if (SoffitBoundary.Min(soffit => sprinkler.Position.DistanceTo(soffit.StartPoint)) > distanceToSprinkler)
			{
				Region.ColorIndex = 4;
				return;
			}


			if (Type == ObstructionType.BasePart)
			{
				// Example: a metric base part 180 wide against limit 200 gives 150; 220 wide gives
				// 240.
				Region.ColorIndex = (Width <= AllowedBaseWidth) ? 150 : 240;
				return;
			}

			var result = NFPAResult;
            switch (result.RuleType)
			{
				case RuleType.NotAllowed:
					Region.ColorIndex = 150;
					break;
				case RuleType.Allowed:
					Region.ColorIndex = 240;
					break;
				default:
					ActualDistanceToSprinkler = GetDistanceTo(sprinkler.Position);

                    Region.ColorIndex = ((ActualDistanceToSprinkler < result.A) ? 240 : 150);
					break;
			}
		}

		/// <summary>
		/// Built from start points only; end points play no part in the allowed ranges.
		/// </summary>
		private void SetAllowedBounds(Line bound1, Line bound2)
		{
			AllowedBoundaryX = new RangeUtils.Range(bound1.StartPoint.X, bound2.StartPoint.X);
			AllowedBoundaryY = new RangeUtils.Range(bound1.StartPoint.Y, bound2.StartPoint.Y);
		}

		/// <summary>
		/// Throws ArgumentException unless the boundaries are parallel. The vertices run along
		/// boundary 1, then back along the feet of its ends on boundary 2, closing a quadrilateral.
		/// </summary>
		private void CreateSoffit(Line partialBoundary1, Line partialBoundary2, ObstructionType soffitType, Autodesk.AutoCAD.ApplicationServices.Document doc, bool canCreateSoffit, bool isBase)
		{
			if (Check.IsParallel(partialBoundary1, partialBoundary2) == false)
                throw new ArgumentException("cant create baby soffit! partialBoundaries are not parallel");

			var partialBoundaryStartPoint = partialBoundary1.StartPoint;
			var partialBoundaryEndPoint = partialBoundary1.EndPoint;
			// Extend false keeps the feet on boundary 2's segment, so a shorter boundary 2 clamps
			// the strip.
			var partialSoffitEndPoint = partialBoundary2.GetClosestPointTo(partialBoundaryEndPoint, false);
			var partialSoffitStartPoint = partialBoundary2.GetClosestPointTo(partialBoundaryStartPoint, false);

			SoffitBoundary = new List<Line>();

			SetAllowedBounds(partialBoundary1, partialBoundary2);

			// The midpoint decides whether a boundary lies on the wall; boundary 1 wins if both
			// do.
			if (Check.IsPointOnPolyline(_wallPolyline, partialBoundary1.GetPointAtDist(partialBoundary1.Length / 2)))
			{
				WallBoundary = partialBoundary1;
				SoffitBoundary.Add(partialBoundary2);
			}
			else if (Check.IsPointOnPolyline(_wallPolyline, partialBoundary2.GetPointAtDist(partialBoundary2.Length / 2)))
			{
				WallBoundary = partialBoundary2;
				SoffitBoundary.Add(partialBoundary1);
			}
			else
			{
				WallBoundary = new Line();
				SoffitBoundary.Add(partialBoundary1);
				SoffitBoundary.Add(partialBoundary2);
			}


			// Width is the gap from boundary 1's start to its foot on boundary 2, which is the
			// perpendicular gap when that foot is not clamped.
			double distance = partialBoundaryStartPoint.DistanceTo(partialSoffitStartPoint);

			// 2D vertices are taken in a plane through the world origin whose normal is the
			// current UCS Z axis.
			var coordinateSystem = doc.Editor.CurrentUserCoordinateSystem;

			Point3d origin = new Point3d(0, 0, 0);

			var vector = new Vector3d(0, 0, 1);

			vector = vector.TransformBy(coordinateSystem);

			var planeToDrawOn = new Plane(origin, vector);

			Polyline = new Polyline();
			Polyline.AddVertexAt(0, partialBoundaryStartPoint.Convert2d(planeToDrawOn), 0, 0, 0);
			Polyline.AddVertexAt(1, partialBoundaryEndPoint.Convert2d(planeToDrawOn), 0, 0, 0);
			Polyline.AddVertexAt(2, partialSoffitEndPoint.Convert2d(planeToDrawOn), 0, 0, 0);
			Polyline.AddVertexAt(3, partialSoffitStartPoint.Convert2d(planeToDrawOn), 0, 0, 0);
			Polyline.Closed = true;

			Region = Polyline.ToRegion();
			Area = Polyline.Area;


			// Example: 152.6 becomes 153 in metric, and 6.04 becomes 6.0 otherwise.
			if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
			{
				Width = Math.Round(distance, 0);
			}
			else
			{
				Width = Math.Round(distance, 1);
			}

			// Depth is the single global soffit height, the same for every soffit.
			Depth = InputData.SoffitHeight;

			IsApplicable = canCreateSoffit;

			Type = soffitType;

			// Base parts get only the width limit, with no rule and no distance lines. Other
			// soffits store both boundaries and fetch their rule, passing this partly built
			// object.
			if (isBase)
            {
                AllowedBaseWidth = 8;

                Type = ObstructionType.BasePart;
                if (InputData.Unit == PelnoFen.Enums.Unit.Metric)
                {
                    AllowedBaseWidth = 200;
                }
            }
            else
            {
                Type = soffitType;
                _linesToCalculateDistanceFromSprinkler.Add(partialBoundary1);
                _linesToCalculateDistanceFromSprinkler.Add(partialBoundary2);

                NFPAResult = Standard.GetObstructionRule(this, true);
                AValue = NFPAResult.A;
            }
        }

		/// <summary>
		/// True when every vertex of this polyline also appears among the other's vertices by exact
		/// Point2d equality. Order is ignored, and extra vertices on the other side don't matter.
		/// </summary>
		public bool Equals(Soffit other)
		{
			var otherVertexCount = other.Polyline.NumberOfVertices;
			var vertexCount = Polyline.NumberOfVertices;

			for (int i = 0; i < vertexCount; i++)
			{
				bool found = false;
				var point = Polyline.GetPoint2dAt(i);

				for (int j = 0; j < otherVertexCount; j++)
				{
					var otherPoint = other.Polyline.GetPoint2dAt(j);
					if (point.Equals(otherPoint))
					{
						found = true;
						break;
					}
				}

				if (found == false)
				{
					return false;
				}
			}

			return true;
		}
	}
}
