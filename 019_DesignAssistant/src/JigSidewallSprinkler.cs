/*
 * Runs an interactive AutoCAD drag that places sidewall sprinklers along a room's walls and
 * previews their coverage as the cursor moves. Move switches the current layer and loops over
 * Editor.Drag, reacting to keywords, cancel and accepted points; AutoCAD calls Sampler to read
 * each cursor point and WorldDraw to paint the preview. Sampler hands the point to the option
 * helper, stores the adjusted position in _movingPoint, and gathers details from overlapping
 * meshes into _meshInfo. The _showMoreInfo flag carries a Ctrl press from WorldDraw or Sampler to
 * the next Sampler call, which opens the details dialog. When the room needs a base pendent, an
 * accepted point hands over to the pendent jig.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Design_Assistant.Pendent;
using Design_Assistant.Properties;
using Design_Assistant.Sprinkler;
using Design_Assistant.ShadowRuleApp;
using GardaVik.Objects;
using PelnoFen.Enums;
using StandardUtils.NSVObjects;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Design_Assistant;

public class JigSidewallSprinkler:DrawJig
{
	/// <summary>
	/// Coverage polygons are rebuilt on each WorldDraw pass that has no modifier key, and cleared
	/// first so that a pass with no area draws nothing left over from the previous one.
	/// </summary>
	List<MPolygon> _uncoveredMPolygons = new List<MPolygon>();

	List<MPolygon> _coveredMPolygons = new List<MPolygon>();

	List<MPolygon> _shadowMPolygones = new List<MPolygon>();

	private TextStyle _textStyle;

	private Hatch _uncovered;

	private Hatch _covered;

	private Hatch _shadow;

	/// <summary>
	/// Set when Ctrl is seen, by Sampler on a still cursor or by WorldDraw; the next Sampler call
	/// opens the details dialog and clears it.
	/// </summary>
	protected bool _showMoreInfo;

	private BlockReference _basePendentBlkRef { get; set; }

	protected List<Hatch> _adjacentSoffits { get; set; }

	protected List<Hatch> _frontSoffits { get; set; }

	private List<Hatch> _baseSoffit { get; set; }

	protected WallsAndSoffits _wallsAndSoffit { get; set; }

	public SidewallSprinkler Sprinkler;

	/// <summary>
	/// Item1 holds title and value pairs for the details dialog, where the first key wins; Item2
	/// holds text entities drawn while Ctrl is held. GetMeshInfo rebuilds both on every cursor
	/// move.
	/// </summary>
	protected (Dictionary<string, string>, List<DBText>) _meshInfo { get; set; }

	/// <summary>
	/// This is the last position after jigOptions adjusted the cursor. Sampler compares raw points
	/// with it to detect motion, and Move starts the next sprinkler here after a placement.
	/// </summary>
	protected Point3d _movingPoint { get; set; }

	/// <summary>
	/// Move rebuilds this before each drag, and WorldDraw reads it on every frame, so it must be
	/// set before Editor.Drag starts.
	/// </summary>
	private ColdSoldering _coldSoldering;

	private JigOptionCreator jigOptions;

	protected Document _doc;

	/// <summary>
	/// A sidewall on the base line the room last set (SetSprinkler), with the room's earlier
	/// coverage, and the soffit hatches that Shift and Alt show.
	/// </summary>
	public JigSidewallSprinkler(WallsAndSoffits wallsAndSoffit)
	{
		_doc = Application.DocumentManager.MdiActiveDocument;
		_wallsAndSoffit = wallsAndSoffit;
		Sprinkler = new SidewallSprinkler(_wallsAndSoffit.SprinklerRotation, _wallsAndSoffit.RoomWalls.Polyline, _wallsAndSoffit.SoffitStructures, _wallsAndSoffit.BaseLine.Item1);
		Sprinkler.SetPreviouslyCoveredArea();
		Sprinkler.UseModifiedBaseSoffit = _wallsAndSoffit.UseModifiedBasePCA;
		jigOptions = new JigOptionCreator(_wallsAndSoffit);
		// The soffit hatches are built once here; WorldDraw draws the adjacent set while Shift is
		// held.
		_adjacentSoffits = HatchSoffit(ObstructionType.AdjacentSoffit);
		_frontSoffits = HatchSoffit(ObstructionType.FrontSoffit);
		_baseSoffit = HatchSoffit(ObstructionType.BaseSoffit);
	}

	public PromptResult Move()
	{
		// The saved layer is restored in finally, whether the loop returns or throws.
		object systemVariable = Application.GetSystemVariable("CLAYER");
		try
		{
			Application.SetSystemVariable("CLAYER", "BRAVOTRALayout");
			Sprinkler.SetMovementBoundaries(_wallsAndSoffit);
			if (_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
			{
				BasePendentIsRequired();
			}
			PromptResult result;
			// Each pass runs one drag. Only the O and S keywords, a confirmed cancel, or a non-OK
			// result from the pendent jig leave the loop.
			while (true)
			{
				_coldSoldering = new ColdSoldering(_wallsAndSoffit);
				result = _doc.Editor.Drag(this);
				switch (result.Status)
				{
				case PromptStatus.Keyword:
					switch (result.StringResult)
					{
					// N drops the current sprinkler and builds a fresh one from the base line and
					// rotation the room has just set, with its movement boundaries reset.
					case "N":
						_wallsAndSoffit.SetSprinkler();
						Sprinkler = new SidewallSprinkler(_wallsAndSoffit.SprinklerRotation, _wallsAndSoffit.RoomWalls.Polyline, _wallsAndSoffit.SoffitStructures, _wallsAndSoffit.BaseLine.Item1);
						Sprinkler.SetPreviouslyCoveredArea();
						Sprinkler.SetMovementBoundaries(_wallsAndSoffit);
						if (_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
						{
							BasePendentIsRequired();
						}
						else
						{
							Sprinkler.UseModifiedBaseSoffit = _wallsAndSoffit.UseModifiedBasePCA;
						}
						break;
					case "F":
					case "E":
						jigOptions.JigKeyword(result.StringResult, Sprinkler, false);
						break;
					case "O":
						return result;
					case "A":
						Sprinkler.Align();
						break;
					case "S":
						return result;
					}
					break;
				// The option helper decides on a cancel, and the loop keeps dragging unless the
				// helper confirms it.
				case PromptStatus.Cancel:
					jigOptions.JigCancel();
					if (jigOptions.Cancel)
					{
						return result;
					}
					break;
				// On an accepted point the sprinkler is appended and moved to the top, then a new
				// one is prepared so the user can keep placing.
				case PromptStatus.OK:
					EntityAppender.Append(Sprinkler, jigOptions, _wallsAndSoffit);
					EntityAppender.MoveSprinklersToTop(_wallsAndSoffit.RoomWalls.Polyline);
					jigOptions.JigOK();
					// Without a base pendent rule, the next sidewall starts at _movingPoint and
					// the drag resumes.
					if (!_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
					{
						_wallsAndSoffit.SetSprinkler();
						Sprinkler = new SidewallSprinkler(_wallsAndSoffit.SprinklerRotation, _wallsAndSoffit.RoomWalls.Polyline, _wallsAndSoffit.SoffitStructures, _wallsAndSoffit.BaseLine.Item1);
						if (_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
						{
							BasePendentIsRequired();
						}
						else
						{
							Sprinkler.UseModifiedBaseSoffit = _wallsAndSoffit.UseModifiedBasePCA;
						}
						Sprinkler.SetMovementBoundaries(_wallsAndSoffit);
						Sprinkler.Position = _movingPoint;
						break;
					}
					// The orientation is switched to Downward only for the pendent jig and set
					// back to Sidewall before its result is checked.
					InputData.SprinklerOrientation = SprinklerOrientation.Downward;
					_wallsAndSoffit.SetSprinkler();
					// The pendent jig starts from the sidewall's position. Any result other than
					// OK ends Move with that result.
					result = new JigPendantSprinkler(_wallsAndSoffit, true, null).Move(Sprinkler.Position);
					InputData.SprinklerOrientation = SprinklerOrientation.Sidewall;
					switch (result.Status)
					{
					case PromptStatus.OK:
						_wallsAndSoffit.SetSprinkler();
						Sprinkler = new SidewallSprinkler(_wallsAndSoffit.SprinklerRotation, _wallsAndSoffit.RoomWalls.Polyline, _wallsAndSoffit.SoffitStructures, _wallsAndSoffit.BaseLine.Item1);
						if (_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
						{
							BasePendentIsRequired();
						}
						else
						{
							Sprinkler.UseModifiedBaseSoffit = _wallsAndSoffit.UseModifiedBasePCA;
						}
						Sprinkler.SetMovementBoundaries(_wallsAndSoffit);
						Sprinkler.Position = _movingPoint;
						break;
					default:
						return result;
					}
					break;
				}
			}
		}
		catch (System.Exception ex)
		{
			throw ex;
		}
		finally
		{
			// CLAYER is put back even when a keyword, a cancel or an exception ends the drag.
			Application.SetSystemVariable("CLAYER", systemVariable);
		}
	}

	/// <summary>
	/// Shows the requirement dialog unless the user has turned it off, then prepares the pendent
	/// block that WorldDraw draws. The block sits at the point DeterminePolylineBounds picks from
	/// the base line's midpoint and is scaled by the block scale.
	/// </summary>
	private void BasePendentIsRequired()
	{
		try
		{
			if (!InputData.DontShowBasePendentRequirement)
			{
				new InformationForm("Pendent Sprinkler Required", _wallsAndSoffit.BaseSoffitPendentRule.Result, Resources.Base_Pendent_Rquired_Icon).ShowDialog();
			}
			Point3d begin = new LineSegment3d(_wallsAndSoffit.BaseLine.Item1.StartPoint, _wallsAndSoffit.BaseLine.Item1.EndPoint).MidPoint;
			var (list, point) = DeterminePolylineBounds.ForPendentBaseSoffit(_wallsAndSoffit, begin);
			_basePendentBlkRef = new BlockReference(point, InputData.PendentBlock.OrdinaryBlock)
			{
				ScaleFactors = new Scale3d(InputData.BlockScale)
			};
			// Marking the rule makes WorldDraw draw _basePendentBlkRef and makes Move's OK branch
			// run the pendent jig.
			_wallsAndSoffit.BaseSoffitPendentRule.IsRequired = true;
		}
		catch (System.Exception ex)
		{
			throw ex;
		}
	}

	/// <summary>
	/// Returns OK only when the cursor moved or Ctrl is held, so AutoCAD redraws; a still cursor
	/// returns NoChange and the preview stays as it is.
	/// </summary>
	protected override SamplerStatus Sampler(JigPrompts prompts)
	{
		try
		{
			if (_showMoreInfo)
			{
				new InformationForm("More Info", _meshInfo.Item1, Resources.Base_Pendent_Rquired_Icon).ShowDialog();
				_showMoreInfo = false;
			}
			JigPromptPointOptions promoptPointOpts = jigOptions.PromoptPointOpts;
			PromptPointResult pointResult = prompts.AcquirePoint(promoptPointOpts);
			switch (pointResult.Status)
			{
			case PromptStatus.OK:
			{
				Point3d value = pointResult.Value;
				Sprinkler.Position = value;
				// The raw cursor is compared with the adjusted point from the previous sample. On
				// a change, jigOptions constrains the point, the mesh details are refreshed, and
				// the sprinkler moves to jigOptions.MovingPoint.
				if (!pointResult.Value.Equals(_movingPoint))
				{
					jigOptions.JigSampler(Sprinkler.Position);
					GetMeshInfo();
					Sprinkler.Position = jigOptions.MovingPoint;
					_movingPoint = Sprinkler.Position;
					return SamplerStatus.OK;
				}
				// Ctrl on a still cursor sets the flag and forces one redraw; the dialog opens on
				// the following sample.
				if ((Control.ModifierKeys & Keys.Control) != Keys.None)
				{
					_showMoreInfo = true;
					return SamplerStatus.OK;
				}
				return SamplerStatus.NoChange;
			}
			default:
				return SamplerStatus.Cancel;
			}
		}
		catch (System.Exception ex)
		{
			System.Windows.Forms.MessageBox.Show("Exception in sampler" + ex.Message);
		}
		// This is reached only after an exception has been shown, and it ends the drag by
		// throwing.
		throw new InvalidOperationException("Should never reach this point while jig");
	}

	/// <summary>
	/// Intersects clones, so neither input region is changed, and the clones are disposed on
	/// return. Regions that only touch along an edge or at a point give zero area and count as not
	/// overlapping.
	/// </summary>
	public static bool HaveIntersection(Region region1, Region region2)
	{
		using Region region3 = region1.Clone() as Region;
		using Region region4 = region2.Clone() as Region;
		region3.BooleanOperation(BooleanOperationType.BoolIntersect, region4);
		return region3.Area > 0.0;
	}

	protected void GetMeshInfo()
	{
		// Starts empty on each call, so details never carry over from an earlier position.
		_meshInfo = (new Dictionary<string, string>(), new List<DBText>());
		foreach (SoffitStructure soffitStructure in _wallsAndSoffit.SoffitStructures)
		{
			foreach (Mesh item in soffitStructure.TotalMesh)
			{
				// Only meshes that overlap the sprinkler's in-room coverage area contribute.
				if (!HaveIntersection(item.Region, Sprinkler.InRoomPCA))
				{
					continue;
				}
				try
				{
					var parentInfo = item.ParentInfo;
					var (infoDictionary, infoText) = parentInfo;
					if (infoDictionary == null && infoText == null)
					{
						continue;
					}
					foreach (KeyValuePair<string, string> entry in parentInfo.Item1)
					{
						// The first entry wins: when two meshes share a key, the first mesh's
						// value is kept.
						if (!_meshInfo.Item1.ContainsKey(entry.Key))
						{
							_meshInfo.Item1.Add(entry.Key, entry.Value);
						}
					}
					_meshInfo.Item2.Add(parentInfo.Item2);
				}
				catch (System.Exception ex)
				{
					// A mesh that fails is reported on the command line and skipped, and the rest
					// still contribute.
					_doc.Editor.WriteMessage("\nError while reading mesh info: " + ex.Message);
				}
			}
		}
		// Messages from the sprinkler's NSV objects join the same dictionary, again without
		// replacing keys that the meshes already set.
		foreach (INSVObject nSVObject in Sprinkler.NSVObjects)
		{
			if (nSVObject != null)
			{
				ObjectMessage message = nSVObject.Message;
				if (!_meshInfo.Item1.ContainsKey(message.Title))
				{
					_meshInfo.Item1.Add(message.Title, message.Content);
				}
			}
		}
	}

	/// <summary>
	/// Builds one hatch for each soffit of the given type across all structures, in structure
	/// order, and returns an empty list when none match.
	/// </summary>
	protected List<Hatch> HatchSoffit(ObstructionType soffitType)
	{
		List<Hatch> list = new List<Hatch>();
		foreach (SoffitStructure soffitStructure in _wallsAndSoffit.SoffitStructures)
		{
			foreach (Soffit soffit in soffitStructure.Soffits)
			{
				if (soffit.Type == soffitType)
				{
					Hatch item = soffit.Region.ToHatch(soffit.Region.ColorIndex, 45);
					list.Add(item);
				}
			}
		}
		return list;
	}

	protected override bool WorldDraw(WorldDraw wd)
	{
		// The modifier keys choose the view. Shift shows adjacent soffits; otherwise Alt shows
		// base soffits; otherwise the coverage hatches are drawn. Shift wins when both are held.
		Keys modifierKeys = Control.ModifierKeys;
		bool shiftPressed = (modifierKeys & Keys.Shift) != Keys.None;
		bool controlPressed = (modifierKeys & Keys.Control) != Keys.None;
		bool altPressed = (modifierKeys & Keys.Alt) != Keys.None;
		try
		{
			// Out-of-room coverage is drawn whatever keys are held, but is skipped when it is
			// disposed or empty.
			if (Sprinkler.OutOfRoomPCA != null && !Sprinkler.OutOfRoomPCA.IsDisposed && Sprinkler.OutOfRoomPCA.Area > 0.0)
			{
				wd.Geometry.Draw(Sprinkler.OutOfRoomPCA);
			}
			if (shiftPressed)
			{
				foreach (Hatch adjacentSoffit in _adjacentSoffits)
				{
					wd.Geometry.Draw(adjacentSoffit);
				}
			}
			else if (altPressed)
			{
				foreach (SoffitStructure soffitStructure in _wallsAndSoffit.SoffitStructures)
				{
					foreach (Soffit soffit in soffitStructure.Soffits)
					{
						if (soffit.Type == ObstructionType.BaseSoffit)
						{
							// Unlike the adjacent soffit hatches, these base soffit hatches are
							// built anew on each frame.
							wd.Geometry.Draw(soffit.Region.ToHatch(soffit.Region.ColorIndex, 50));
						}
					}
				}
			}
			else
			{
				_coveredMPolygons.Clear();
				_uncoveredMPolygons.Clear();
				_shadowMPolygones.Clear();
				if (Sprinkler.UncoveredArea != null && Sprinkler.UncoveredArea.Area > 0.0)
				{
					_uncoveredMPolygons = Sprinkler.UncoveredArea.ToMPolygon(240, 45);
					foreach (MPolygon uncoveredPolygon in _uncoveredMPolygons)
					{
						wd.Geometry.Draw(uncoveredPolygon);
					}
				}
				if (Sprinkler.CoveredArea != null && Sprinkler.CoveredArea.Area > 0.0)
				{
					_coveredMPolygons = Sprinkler.CoveredArea.ToMPolygon(150, 55);
					foreach (MPolygon coveredPolygon in _coveredMPolygons)
					{
						wd.Geometry.Draw(coveredPolygon);
					}
				}
				if (Sprinkler.TotalShadow != null && Sprinkler.TotalShadow.Area > 0.0)
				{
					_shadowMPolygones = Sprinkler.TotalShadow.ToMPolygon(Sprinkler.TotalShadow.ColorIndex, 55);
					foreach (MPolygon shadowMPolygone in _shadowMPolygones)
					{
						wd.Geometry.Draw(shadowMPolygone);
					}
					if (Sprinkler.ShadowInfo != null)
					{
						wd.Geometry.Draw(Sprinkler.ShadowInfo);
					}
				}
			}
			// The restricted and intermediate zones of each NSV object are drawn over the
			// coverage, followed by the cooling sprinklers, the sprinkler block and any base
			// pendent.
			foreach (INSVObject nSVObject in Sprinkler.NSVObjects)
			{
				if (nSVObject != null)
				{
					if (nSVObject.Zone.RestrictedRegion != null)
					{
						wd.Geometry.Draw(nSVObject.Zone.RestrictedHatch);
					}
					if (nSVObject.Zone.IntermediateRegion != null)
					{
						wd.Geometry.Draw(nSVObject.Zone.IntermediateHatch);
					}
				}
			}
			foreach (Entity coolingSprinkler in _coldSoldering.GetSprinklersThatCoolSprinklerToJigSideWall(Sprinkler))
			{
				wd.Geometry.Draw(coolingSprinkler);
			}
			wd.Geometry.Draw(Sprinkler.BlockRef);
			if (Sprinkler.TotalShadow != null && Sprinkler.TotalShadow.Area > 0.0 && Sprinkler.ShadowInfo != null)
			{
				wd.Geometry.Draw(Sprinkler.ShadowInfo);
			}
			if (_wallsAndSoffit.BaseSoffitPendentRule.IsRequired)
			{
				wd.Geometry.Draw(_basePendentBlkRef);
			}
			if (jigOptions.DimLineA != null)
			{
				wd.Geometry.Draw(jigOptions.DimLineA);
			}
			if (jigOptions.DimLineB != null)
			{
				wd.Geometry.Draw(jigOptions.DimLineB);
			}
			// Setting _showMoreInfo here means the next Sampler call opens the details dialog, so
			// holding Ctrl both shows the text and queues the dialog.
			if (controlPressed || _showMoreInfo)
			{
				foreach (DBText infoText in _meshInfo.Item2)
				{
					wd.Geometry.Draw(infoText);
				}
				_showMoreInfo = true;
			}
			return true;
		}
		catch (System.Exception ex)
		{
			// Returning true after the report keeps the drag running when drawing fails.
			System.Windows.Forms.MessageBox.Show("exception in world draw " + ex.Message);
			return true;
		}
	}
}
