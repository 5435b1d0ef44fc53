/*
 * Splits a closed wall outline into two sides at the points where a soffit polyline meets it, and
 * records which side the soffit belongs to. ChooseStructure stores the document, wall and soffit
 * in static fields and then calls FindWallSegment. FindWallSegment maps the soffit's ends to wall
 * parameters and builds both candidate sides with one of the two builder methods. It then picks a
 * side from the soffit's stored "Layout App" xdata, or asks the user with a hatched preview when
 * none is stored. The result lands in the static _wallSegment, _completePolyline and _region
 * fields, so each call overwrites the last and callers read them after ChooseStructure returns.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System;
using TalsaNix;
using Inscribed = Design_Assistant.Inscribed;
using NSVLibUtils;
using NSVLibUtils.Welmebex;

namespace GardaVik.WallSoffit
{
	internal class BuildSingleSoffitStructure
	{
		/// <summary>
		/// Document whose editor prompts the user and whose UCS flattens points; set on each
		/// ChooseStructure call.
		/// </summary>
		private static Document _doc;

		private static Database _db;

		/// <summary>
		/// Closed outline of the chosen side, made of wall vertices joined to the soffit's
		/// vertices; null after the user rejects the soffit.
		/// </summary>
		public static Polyline _completePolyline { get; protected set; } = new Polyline();

		/// <summary>
		/// Open soffit polyline whose start and end are matched to the wall; a closed input is
		/// replaced here by an open inscribed version.
		/// </summary>
		private static Polyline _soffitFace = new Polyline();

		/// <summary>
		/// The closed soffit as passed in, set only when the input was closed so that xdata reads
		/// and writes and removal can target it; null otherwise.
		/// </summary>
		private static Polyline _soffiPl;

		/// <summary>
		/// Wall outline whose parameters index its vertices; both builders wrap past vertex 0,
		/// treating it as a loop.
		/// </summary>
		private static Polyline _wallPl;

		private static Polyline _wallSegment = new Polyline();

		private static Region _region = new Region();

		/// <summary>
		/// Set once a closed face has been inscribed; ChooseStructure does not clear it.
		/// </summary>
		private static bool _inscribed = false;

		public static void ChooseStructure(Document doc, Polyline soffitPolyline, Polyline wallPL)
		{
			// Must run before the public result is read, since FindWallSegment works only from
			// these fields; _soffiPl is cleared so a closed soffit from an earlier call is not
			// reused.
			_doc = doc;
			_db = _doc.Database;
			_soffitFace = soffitPolyline;
			_wallPl = wallPL;
			_soffiPl = null;
			FindWallSegment();
		}

		private static void FindWallSegment()
		{
			if (_soffitFace.Closed)
			{
				// A closed face has no free ends to match to the wall, so an open version from
				// Inscribed drives the parameter work while the closed original keeps the xdata.
				Inscribed inscribed = new Inscribed(_wallPl);
				_soffiPl = _soffitFace;
				_soffitFace = inscribed.OpenInscribed(_soffitFace.Clone() as Polyline);
				_inscribed = true;
				_wallSegment = _wallPl;
			}
			int numberOfVertices = _soffitFace.NumberOfVertices;
			// A wall parameter's whole part is a vertex index and its fraction lies along the next
			// segment, so for a straight segment 1.4 sits 40% of the way from vertex 1 to vertex
			// 2.
			Point3d closestPointTo = _wallPl.GetClosestPointTo(_soffitFace.StartPoint, extend: false);
			double parameterAtPoint = _wallPl.GetParameterAtPoint(closestPointTo);
			Point3d closestPointTo2 = _wallPl.GetClosestPointTo(_soffitFace.EndPoint, extend: false);
			// The 0.01 step keeps the end parameter just below a vertex when the soffit end lands
			// exactly on one, so Floor(num) does not pull that vertex into the first side.
			// Example: end at parameter 3 gives 2.99, so the first loop stops at vertex 2. The cut
			// point itself is the soffit's true end on the wall.
			double num = _wallPl.GetParameterAtPoint(closestPointTo2) - 0.01;
			Polyline wallSegment = new Polyline();
			Polyline wallSegment2 = new Polyline();
			Polyline completePolyline = new Polyline();
			Polyline completePolyline2 = new Polyline();
			// The lower parameter decides which builder walks the wall forward without passing
			// vertex 0 for side one; equal values go to the second builder.
			if (parameterAtPoint < num)
			{
				StartParamLessThanEndParam(parameterAtPoint, num, out wallSegment, out wallSegment2, out completePolyline, out completePolyline2);
			}
			else
			{
				EndParamLessThanStartParam(parameterAtPoint, num, out wallSegment, out wallSegment2, out completePolyline, out completePolyline2);
			}
			try
			{
				Polyline polyline = new Polyline();
				Polyline polyline2 = new Polyline();
				Polyline polyline3 = new Polyline();
				Polyline polyline4 = new Polyline();
				// The two sides are sorted by area: polyline and polyline4 hold the smaller side's
				// wall stretch and outline, polyline2 and polyline3 the larger side's. The
				// reference comparison works because FindSmallerPolyline returns one of its two
				// arguments.
				polyline4 = FindSmallerPolyline(completePolyline, completePolyline2);
				if (polyline4 == completePolyline)
				{
					polyline = wallSegment;
					polyline4 = completePolyline;
					polyline2 = wallSegment2;
					polyline3 = completePolyline2;
				}
				else
				{
					polyline = wallSegment2;
					polyline4 = completePolyline2;
					polyline2 = wallSegment;
					polyline3 = completePolyline;
				}
				// A stored choice wins over a prompt; for a closed soffit the xdata is read from
				// the original, not from the inscribed copy.
				string text = ReadXdata(_soffitFace, "Layout App");
				if (_soffiPl != null)
				{
					text = ReadXdata(_soffiPl, "Layout App");
				}
				if (text == null)
				{
					// In the returned tuple the second item is the chosen wall stretch and the
					// third the closed outline.
					var (text2, polyline5, polyline6) = LetUserDecide(wallSegment, wallSegment2, completePolyline, completePolyline2);
					if (text2 == "yes")
					{
						_wallSegment = polyline5;
						_region = polyline6.ToRegion();
						_completePolyline = polyline6;
					}
					else
					{
						_wallSegment = null;
						_region = null;
						_completePolyline = null;
						// Rejection removes the soffit: the face itself when it has a database id,
						// otherwise the closed original, which exists only when the input was
						// closed.
						if (_soffitFace.ObjectId != ObjectId.Null)
						{
							_db.RemoveObject(new ObjectIdCollection
							{
								_soffitFace.ObjectId
							});
						}
						else
						{
							_db.RemoveObject(new ObjectIdCollection
							{
								_soffiPl.ObjectId
							});
						}
					}
				}
				else if (text == "smaller area")
				{
					// "smaller area" selects the smaller side; ReadXdata's only other non-null
					// answer, "larger area", falls to the else branch.
					_wallSegment = polyline;
					_completePolyline = polyline4;
				}
				else
				{
					_wallSegment = polyline2;
					_completePolyline = polyline3;
				}
				// On the rejection path _completePolyline is null here, and so is the region.
				_region = _completePolyline?.ToRegion();
			}
			catch (System.Exception)
			{
				// Any failure while choosing a side surfaces as this one exception type and
				// message.
				throw new System.Exception("error while defining which side is soffit");
			}
		}

		/// <summary>
		/// Returns the second outline only when the first is strictly larger, so equal areas give
		/// the first. Example: areas 12 and 30 give the first, 30 and 12 the second.
		/// </summary>
		private static Polyline FindSmallerPolyline(Polyline completePolyline1, Polyline completePolyline2)
		{
			Polyline result = new Polyline();
			if (completePolyline1.Area > completePolyline2.Area)
			{
				result = completePolyline2;
			}
			else
			{
				result = completePolyline1;
			}
			return result;
		}

		/// <summary>
		/// Offers the smaller side first, hatches it and prompts Yes, No or Invert. Invert swaps
		/// the preview to the other side and prompts again, while Yes or No ends the loop. The
		/// answer is written to the soffit's xdata in the same transaction.
		/// </summary>
		private static (string decision, Polyline soffitBoundary, Polyline wallBoundary) LetUserDecide(Polyline wallSegment1, Polyline wallSegment2, Polyline completePolyline1, Polyline completePolyline2)
		{
			Polyline polyline = new Polyline();
			Polyline polyline2 = new Polyline();
			Polyline polyline3 = new Polyline();
			Polyline polyline4 = FindSmallerPolyline(completePolyline1, completePolyline2);
			if (polyline4 == completePolyline1)
			{
				polyline = wallSegment1;
				polyline3 = completePolyline2;
				polyline2 = wallSegment2;
			}
			else
			{
				polyline = wallSegment2;
				polyline3 = completePolyline1;
				polyline2 = wallSegment1;
			}
			using (Transaction transaction = _db.TransactionManager.StartTransaction())
			{
				PromptKeywordOptions promptKeywordOptions = new PromptKeywordOptions("Accept soffit?");
				promptKeywordOptions.Keywords.Add("Yes");
				promptKeywordOptions.Keywords.Add("No");
				promptKeywordOptions.Keywords.Add("Invert");
				promptKeywordOptions.AllowNone = false;
				promptKeywordOptions.Keywords.Default = "Yes";
				Polyline polyline5 = polyline;
				Polyline polyline6 = polyline4;
				// The first offer is the smaller side, so "smaller area" is written before the
				// first prompt and stays stored if the user accepts it.
				if (_soffitFace.ObjectId != ObjectId.Null)
				{
					SetXData(transaction, _soffitFace.ObjectId, "Layout App", "smaller area");
				}
				else
				{
					SetXData(transaction, _soffiPl.ObjectId, "Layout App", "smaller area");
				}
				var (decision, soffitBoundary, wallBoundary) = (decision: string.Empty, soffitBoundary: (Polyline)null, wallBoundary: (Polyline)null);
				while (true)
				{
					// Each pass draws a fresh preview of the side currently offered and flushes
					// graphics so it shows before the prompt waits.
					Hatch hatch = polyline6.ToRegion().ToHatch(51, 80);
					ObjectsUtils.DrawObjects(new Entity[] { hatch });
					_db.TransactionManager.QueueForGraphicsFlush();
					PromptResult keywords = _doc.Editor.GetKeywords(promptKeywordOptions);
					// Escape or any other non-OK result counts as No.
					if (keywords.Status != PromptStatus.OK)
					{
						(decision, soffitBoundary, wallBoundary) = ("no", null, null);
					}
					else if (keywords.StringResult == "Invert")
					{
						// Invert toggles by checking which wall stretch is current and rewrites
						// the stored xdata to match; since the loop continues, the user sees the
						// other side and must answer again.
						if (polyline5 == polyline)
						{
							if (_soffitFace.ObjectId != ObjectId.Null)
							{
								SetXData(transaction, _soffitFace.ObjectId, "Layout App", "larger area");
							}
							else
							{
								SetXData(transaction, _soffiPl.ObjectId, "Layout App", "larger area");
							}
							polyline5 = polyline2;
							polyline6 = polyline3;
							(decision, soffitBoundary, wallBoundary) = ("yes", polyline5, polyline6);
						}
						else
						{
							if (_soffitFace.ObjectId != ObjectId.Null)
							{
								SetXData(transaction, _soffitFace.ObjectId, "Layout App", "smaller area");
							}
							else
							{
								SetXData(transaction, _soffiPl.ObjectId, "Layout App", "smaller area");
							}
							polyline5 = polyline;
							polyline6 = polyline4;
							(decision, soffitBoundary, wallBoundary) = ("yes", polyline5, polyline6);
						}
					}
					else if (keywords.StringResult == "No")
					{
						(decision, soffitBoundary, wallBoundary) = ("no", null, null);
					}
					else if (keywords.StringResult == "Yes")
					{
						(decision, soffitBoundary, wallBoundary) = ("yes", polyline5, polyline6);
					}
					// The preview hatch is removed on every pass, so at most one is shown at a
					// time.
					_db.RemoveObject(new ObjectIdCollection
					{
						hatch.ObjectId
					});
					if (keywords.StringResult != "Invert")
					{
						break;
					}
				}
				// Commit keeps the last xdata written, including when the answer was No.
				transaction.Commit();
				return (decision: decision, soffitBoundary: soffitBoundary, wallBoundary: wallBoundary);
			}
		}

		/// <summary>
		/// Builds both sides when the soffit's start parameter is below its end. Example: with 6
		/// wall vertices, start 1.4 and end 3.99, side one runs start cut, 2, 3, end cut, and side
		/// two runs end cut, 4, 5, 0, 1, start cut.
		/// </summary>
		private static void StartParamLessThanEndParam(double startParam, double endParam, out Polyline wallSegment1, out Polyline wallSegment2, out Polyline completePolyline1, out Polyline completePolyline2)
		{
			// The plane through the origin, normal to the UCS Z axis, flattens the exact cut
			// points to 2D.
			Matrix3d currentUserCoordinateSystem = _doc.Editor.CurrentUserCoordinateSystem;
			Point3d origin = new Point3d(0.0, 0.0, 0.0);
			Vector3d normal = new Vector3d(0.0, 0.0, 1.0);
			normal = normal.TransformBy(currentUserCoordinateSystem);
			Plane plane = new Plane(origin, normal);
			wallSegment1 = new Polyline();
			completePolyline1 = new Polyline();
			Point2d point2d = _wallPl.GetPointAtParameter(startParam).Convert2d(plane);
			wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			// Ceiling and Floor keep only the whole vertices inside the stretch: start 1.4 and end
			// 3.99 give i = 2 and 3.
			for (int i = (int)Math.Ceiling(startParam); i <= Math.Floor(endParam); i++)
			{
				point2d = _wallPl.GetPoint2dAt(i);
				wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			point2d = _wallPl.GetClosestPointTo(_soffitFace.EndPoint, false).Convert2d(plane);
			wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			wallSegment1 = wallSegment1.RemoveLoopsFromPolyline();
			// Soffit vertices go in reverse, from its end back to its start, so the outline runs
			// along the wall forward and returns along the soffit.
			for (int num = _soffitFace.NumberOfVertices - 1; num >= 0; num--)
			{
				point2d = _soffitFace.GetPoint2dAt(num);
				completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			completePolyline1 = completePolyline1.RemoveLoopsFromPolyline();
			completePolyline1.Closed = true;
			completePolyline2 = new Polyline();
			wallSegment2 = new Polyline();
			point2d = _wallPl.GetClosestPointTo(_soffitFace.EndPoint, false).Convert2d(plane);
			wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			// Side two wraps around: from Ceiling(end) up to the last vertex, then from vertex 0
			// through Floor(start).
			for (int j = (int)Math.Ceiling(endParam); j < _wallPl.NumberOfVertices; j++)
			{
				point2d = _wallPl.GetPoint2dAt(j);
				wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			for (int k = 0; k <= Math.Floor(startParam); k++)
			{
				point2d = _wallPl.GetPoint2dAt(k);
				wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			point2d = _wallPl.GetPointAtParameter(startParam).Convert2d(plane);
			wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			wallSegment2 = wallSegment2.RemoveLoopsFromPolyline();
			// Here the soffit is added start to end, because side two's wall vertices finish near
			// the soffit start.
			for (int l = 0; l < _soffitFace.NumberOfVertices; l++)
			{
				point2d = _soffitFace.GetPoint2dAt(l);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			completePolyline2 = completePolyline2.RemoveLoopsFromPolyline();
			completePolyline2.Closed = true;
			// ACI colours 1 (red) and 4 (cyan) tell the two outlines apart.
			completePolyline1.ColorIndex = 1;
			completePolyline2.ColorIndex = 4;
		}

		/// <summary>
		/// Mirror of the other builder for a start parameter at or above the end. Example: start
		/// 3.6 and end 1.2 on 6 vertices give side one vertices 2, 3 between the cuts, and side two
		/// 4, 5, 0, 1.
		/// </summary>
		private static void EndParamLessThanStartParam(double startParam, double endParam, out Polyline wallSegment1, out Polyline wallSegment2, out Polyline completePolyline1, out Polyline completePolyline2)
		{
			Matrix3d currentUserCoordinateSystem = _doc.Editor.CurrentUserCoordinateSystem;
			Point3d origin = new Point3d(0.0, 0.0, 0.0);
			Vector3d normal = new Vector3d(0.0, 0.0, 1.0);
			normal = normal.TransformBy(currentUserCoordinateSystem);
			Plane plane = new Plane(origin, normal);
			completePolyline1 = new Polyline();
			Point2d point2d = default(Point2d);
			// Outline one starts with the soffit from start to end, and the wall vertices that
			// follow run from the end cut back toward the start cut, closing the loop.
			for (int i = 0; i < _soffitFace.NumberOfVertices; i++)
			{
				point2d = _soffitFace.GetPoint2dAt(i);
				completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			wallSegment1 = new Polyline();
			point2d = _wallPl.GetClosestPointTo(_soffitFace.EndPoint, false).Convert2d(plane);
			wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			for (int j = (int)Math.Ceiling(endParam); j <= Math.Floor(startParam); j++)
			{
				point2d = _wallPl.GetPoint2dAt(j);
				wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			point2d = _wallPl.GetPointAtParameter(startParam).Convert2d(plane);
			wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			wallSegment1 = wallSegment1.RemoveLoopsFromPolyline();
			completePolyline1 = completePolyline1.RemoveLoopsFromPolyline();
			completePolyline1.Closed = true;
			wallSegment2 = new Polyline();
			// point2d still holds the start cut from the line above, so side two begins at the
			// soffit start.
			wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			completePolyline2 = new Polyline();
			for (int k = (int)Math.Ceiling(startParam); k < _wallPl.NumberOfVertices; k++)
			{
				point2d = _wallPl.GetPoint2dAt(k);
				_db.Pdmode = 34;
				wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			for (int l = 0; l <= Math.Floor(endParam); l++)
			{
				point2d = _wallPl.GetPoint2dAt(l);
				wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			point2d = _wallPl.GetClosestPointTo(_soffitFace.EndPoint, false).Convert2d(plane);
			wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			wallSegment2 = wallSegment2.RemoveLoopsFromPolyline();
			// Reversed soffit vertices lead from the end cut back to the start, where this side's
			// wall vertices began.
			for (int num = _soffitFace.NumberOfVertices - 1; num >= 0; num--)
			{
				point2d = _soffitFace.GetPoint2dAt(num);
				completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, point2d, 0.0, 0.0, 0.0);
			}
			completePolyline2 = completePolyline2.RemoveLoopsFromPolyline();
			completePolyline2.Closed = true;
			completePolyline1.ColorIndex = 1;
			completePolyline2.ColorIndex = 4;
		}

		/// <summary>
		/// Returns the wall region with the soffit's area subtracted; only the first region built
		/// from the soffit curve is used, and the wall region is cloned before the subtraction
		/// changes it.
		/// </summary>
		private static Region CreateInscribedSoffitRegion()
		{
			DBObjectCollection dBObjectCollection = new DBObjectCollection();
			dBObjectCollection.Add(_soffitFace);
			Region region = Region.CreateFromCurves(dBObjectCollection)[0] as Region;
			Region region2 = (_wallPl.ToRegion().Clone() as Region);
			region2.BooleanOperation(BooleanOperationType.BoolSubtract, region);
			return region2;
		}

		/// <summary>
		/// Returns "smaller area", "larger area" or null from the entity's xdata under appName,
		/// working in the active document's database.
		/// </summary>
		public static string ReadXdata(Entity soffitPolyline, string appName)
		{
			using (Autodesk.AutoCAD.DatabaseServices.Transaction transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
			{
				RegAppTable regAppTable = (RegAppTable)transaction.GetObject(Application.DocumentManager.MdiActiveDocument.Database.RegAppTableId, OpenMode.ForRead);
				// An unregistered app name means no entity can hold its xdata yet, so the name is
				// registered and committed and null is returned.
				if (!regAppTable.Has(appName))
				{
					using (RegAppTableRecord newlyCreatedDBObject = new RegAppTableRecord
					{
						Name = appName
					})
					{
						regAppTable.UpgradeOpen();
						regAppTable.Add(newlyCreatedDBObject);
						regAppTable.DowngradeOpen();
						transaction.AddNewlyCreatedDBObject(newlyCreatedDBObject, add: true);
						transaction.Commit();
					}
					return null;
				}
				ResultBuffer xDataForApplication = soffitPolyline.GetXDataForApplication(appName);
				if (xDataForApplication == null)
				{
					return null;
				}
				// Only string items (group 1000) are checked, case-insensitively, and the first
				// match of either phrase wins; early returns dispose the read-only transaction
				// uncommitted, which changes nothing.
				foreach (TypedValue item in xDataForApplication.AsArray())
				{
					if (item.TypeCode == 1000 && item.Value.ToString().ToLower() == "smaller area")
					{
						return "smaller area";
					}
					if (item.TypeCode == 1000 && item.Value.ToString().ToLower() == "larger area")
					{
						return "larger area";
					}
				}
				transaction.Commit();
				return null;
			}
		}

		/// <summary>
		/// Writes inside the caller's transaction, so nothing is saved until that transaction
		/// commits; the app name is registered first because AutoCAD rejects xdata for an
		/// unregistered application.
		/// </summary>
		public static void SetXData(Autodesk.AutoCAD.DatabaseServices.Transaction tr, ObjectId soffitPolylineID, string appName, string xData)
		{
			RegAppTable regAppTable = (RegAppTable)tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.RegAppTableId, OpenMode.ForRead);
			if (!regAppTable.Has(appName))
			{
				using (RegAppTableRecord regAppTableRecord = new RegAppTableRecord())
				{
					regAppTableRecord.Name = appName;
					regAppTable.UpgradeOpen();
					regAppTable.Add(regAppTableRecord);
					regAppTable.DowngradeOpen();
					tr.AddNewlyCreatedDBObject(regAppTableRecord, add: true);
				}
			}
			Entity entity = tr.GetObject(soffitPolylineID, OpenMode.ForWrite) as Entity;
			// Group 1001 names the application and the single 1000 string carries the choice, the
			// shape ReadXdata scans for.
			ResultBuffer xData2 = new ResultBuffer(new TypedValue(1001, appName), new TypedValue(1000, xData));
			entity.XData = xData2;
		}
	}
}
