/*
 * Runs a drag jig that places pendent sprinklers in one room, previewing coverage, shadows,
 * restricted zones and mesh information as the cursor moves. Move loops over Editor.Drag. Each
 * drag calls Sampler, which positions the sprinkler, snapping it to the nearest tile center when
 * enabled, and rebuilds _meshInfo. WorldDraw then renders the preview according to the Shift and
 * Ctrl keys. On OK the sprinkler is appended to the drawing. Outside base-soffit mode a fresh
 * sprinkler, carrying the room's rotation, replaces it and the loop continues. Keywords change
 * options, rotate or align the sprinkler, or end the command.
 */
#nullable disable
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Design_Assistant.Pendent;
using Design_Assistant.Properties;
using Design_Assistant.Sprinkler;
using GardaVik.Objects;
using StandardUtils.BRAVOTRAObjects;
using StandardUtils.NSVObjects;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Design_Assistant.Pendent
{
  public class JigPendantSprinkler : DrawJig
  {
    /// <summary>
    /// The sprinkler being dragged. Move replaces it with a new instance after each placement
    /// unless base-soffit mode is on.
    /// </summary>
    private Design_Assistant.Sprinkler.PendentSprinkler Sprinkler;
    private Point3d _movingPoint;
    /// <summary>
    /// Candidate tile centers; a non-null list turns snapping on in the constructor.
    /// </summary>
    private List<Point3d> _centerPoints;
    private JigOptionCreator jigOptions;
    /// <summary>
    /// Copied from loopOnce; when true, Move returns after the first placement instead of starting
    /// another sprinkler.
    /// </summary>
    private bool pendentForBaseSoffit;
    /// <summary>
    /// WorldDraw toggles this: a Shift preview turns snapping off for the following samples and a
    /// plain preview turns it back on.
    /// </summary>
    private bool restrictToCenter;
    private bool didRotate { get; set; }
    private Document _doc;
    private WallsAndSoffits _wallsAndSoffit;
    /// <summary>
    /// MPolygons from the last plain preview are kept here so the next WorldDraw can dispose them
    /// before building new ones.
    /// </summary>
    private List<MPolygon> _uncoveredMPolygons = new List<MPolygon>();
    private List<MPolygon> _coveredMPolygons = new List<MPolygon>();
    private List<MPolygon> _shadowMPolygones = new List<MPolygon>();
    /// <summary>
    /// Rebuilt before every drag in Move and queried by WorldDraw, so it must be set before any
    /// drag starts.
    /// </summary>
    private ColdSoldering _coldSoldering;

    public JigPendantSprinkler(
      WallsAndSoffits wallsAndSoffit,
      bool loopOnce = false,
      List<Point3d>? centerPoints = null)
    {
      this._doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
      this._wallsAndSoffit = wallsAndSoffit;
      // Builds the sprinkler from the room polyline, soffits, ceiling pocket applicability and
      // small-room flag, then records the area already covered before this placement.
      this.Sprinkler = new Design_Assistant.Sprinkler.PendentSprinkler(this._wallsAndSoffit.RoomWalls.Polyline, this._wallsAndSoffit.SoffitStructures, this._wallsAndSoffit.CeilingPocketRule.IsApplicable, this._wallsAndSoffit.IsSmallRoom);
      this.Sprinkler.SetPreviouslyCoveredArea();
      this._centerPoints = centerPoints;
      if (centerPoints != null)
      {
        this.restrictToCenter = true;
      }
      // HasRotatedSprinklerInRoom.Item1 says whether the room already has a rotated sprinkler;
      // Item2 holds that rotation.
      this.jigOptions = new JigOptionCreator(this._wallsAndSoffit, this._wallsAndSoffit.HasRotatedSprinklerInRoom.Item1);
      this.pendentForBaseSoffit = loopOnce;
    }


    /// <summary>
    /// Item1 maps message titles to contents, keeping the first value when a key repeats; Item2
    /// holds mesh texts drawn while Ctrl is held.
    /// </summary>
    private (Dictionary<string, string>, List<DBText>) _meshInfo { get; set; }

    /// <summary>
    /// Records L and R small-room rotations in the order the user chose them.
    /// </summary>
    private List<string> _smallRoomRotations { get; set; } = new List<string>();


    /// <summary>
    /// Returns null if movement boundaries cannot be set. It returns the prompt result on a
    /// confirmed cancel, on keywords O or S, or after one placement in base-soffit mode. Otherwise
    /// it loops, placing one sprinkler per OK.
    /// </summary>
    public PromptResult Move(Point3d? baseSoffitPendentPoint = null)
    {
      // Applies the room's stored rotation (Item2) before the boundaries are computed.
      this.Sprinkler.Rotate(this._wallsAndSoffit.HasRotatedSprinklerInRoom.Item2);
      if (!Sprinkler.SetMovementBoundaries(_wallsAndSoffit, baseSoffitPendentPoint))
      {
        return null;
      }

      // The current layer is saved here and restored in the finally block, so placed entities go
      // on BRAVOTRALayout while the user's layer survives any exit path.
      object clayer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER");
      try
      {
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CLAYER", "BRAVOTRALayout");
        PromptResult promptResult;
        while (true)
        {
          // Created anew before each drag, so it is built from _wallsAndSoffit as it stands after
          // any previous placement.
          this._coldSoldering = new ColdSoldering(this._wallsAndSoffit, null);
          promptResult = this._doc.Editor.Drag((Jig)this);
          switch (promptResult.Status)
          {
            // jigOptions decides whether a cancel is final; if its Cancel flag stays false, the
            // drag restarts.
            case PromptStatus.Cancel:
              jigOptions.JigCancel();
              if (jigOptions.Cancel)
              {
                return promptResult;
              }

              continue;
            case PromptStatus.Keyword:
              switch (promptResult.StringResult)
              {
                // E and F go to jigOptions together with the sprinkler and the room's rotation
                // flag, and then the drag restarts.
                case "E":
                  this.jigOptions.JigKeyword(promptResult.StringResult, this.Sprinkler, this._wallsAndSoffit.HasRotatedSprinklerInRoom.Item1);
                  continue;
                case "F":
                  this.jigOptions.JigKeyword(promptResult.StringResult, this.Sprinkler, this._wallsAndSoffit.HasRotatedSprinklerInRoom.Item1);
                  continue;
                // L and R rotate the extended PCA for small rooms and record the direction.
                case "L":
                  this.Sprinkler.RotateExtendedPCAforSmallRoom("L");
                  _smallRoomRotations.Add("L");
                  continue;
                case "R":
                  this.Sprinkler.RotateExtendedPCAforSmallRoom("R");
                  _smallRoomRotations.Add("R");
                  continue;
                // O and S end Move, so the caller can read StringResult from the returned result.
                case "O":
                  return promptResult;
                case "A":
                  this.Sprinkler.Align();
                  continue;
                case "S":
                  return promptResult;
                default:
                  continue;
              }
            // Only OK falls through to placement; every other status restarts the drag.
            case PromptStatus.OK:
              break;
            default:
              continue;
          }
          this.didRotate = true;
          // Appends the placed sprinkler using the current options, then calls MoveSprinklersToTop
          // for the room polyline.
          EntityAppender.Append(Sprinkler, jigOptions, _wallsAndSoffit);
          EntityAppender.MoveSprinklersToTop(_wallsAndSoffit.RoomWalls.Polyline);


          if (this.pendentForBaseSoffit)
          {
            // Base-soffit mode sets the shared orientation to DontRotate and ends after this
            // single placement.
            InputData.SprinklerOrientation = PelnoFen.Enums.SprinklerOrientation.DontRotate;
            if (this.pendentForBaseSoffit)
            {
              return promptResult;
            }
          }
          else
          {
            // Marks the room as holding a rotated sprinkler with this PCA's rotation, so the next
            // sprinkler and options see Item1 as true.
            this._wallsAndSoffit.HasRotatedSprinklerInRoom = (true, this.Sprinkler.PCA.Rotation);
            this._wallsAndSoffit.SetSprinkler();
            // A fresh sprinkler is built for the next placement; if its boundaries cannot be set,
            // Move returns null.
            Sprinkler = new Design_Assistant.Sprinkler.PendentSprinkler(_wallsAndSoffit.RoomWalls.Polyline, _wallsAndSoffit.SoffitStructures, _wallsAndSoffit.CeilingPocketRule.IsApplicable, _wallsAndSoffit.IsSmallRoom);

            if (!Sprinkler.SetMovementBoundaries(_wallsAndSoffit))
            {
              return null;
            }

            // Only small rooms reapply the stored rotation to the new sprinkler here, whereas the
            // entry to Move rotates without this check.
            if (_wallsAndSoffit.IsSmallRoom && _wallsAndSoffit.HasRotatedSprinklerInRoom.Item1)
            {
              Sprinkler.Rotate(_wallsAndSoffit.HasRotatedSprinklerInRoom.Item2);
            }
          }
          // The finished options get JigOK, then new options are built from the updated rotation
          // flag, and the covered area is re-read for the next sprinkler.
          jigOptions.JigOK();
          jigOptions = new JigOptionCreator(_wallsAndSoffit, _wallsAndSoffit.HasRotatedSprinklerInRoom.Item1);
          this.Sprinkler.SetPreviouslyCoveredArea();
        }
      }
      catch (Exception ex)
      {
        throw ex;
      }
      finally
      {
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CLAYER", clayer);
      }
    }

    /// <summary>
    /// Rebuilds _meshInfo from scratch on every sample. It first takes messages from the
    /// sprinkler's non-null NSV objects. Then, unless the sprinkler is under a soffit, it adds the
    /// parent info of each soffit mesh whose region overlaps InRoomPCA with positive area. A
    /// failure on one mesh is written to the command line and that mesh is skipped.
    /// </summary>
    private void GetMeshInfo()
    {
      this._meshInfo = (new Dictionary<string, string>(), new List<DBText>());
      foreach (INSVObject bravotraObject in this.Sprinkler.NSVObjects)
      {
        if (bravotraObject != null)
        {
          ObjectMessage message = bravotraObject.Message;
          if (!this._meshInfo.Item1.ContainsKey(message.Title))
          {
            this._meshInfo.Item1.Add(message.Title, message.Content);
          }
        }
      }


      // Under a soffit, only the object messages are collected.
      if (this.Sprinkler.IsUnderSoffit)
      {
        return;
      }
      foreach (SoffitStructure soffitStructure in this._wallsAndSoffit.SoffitStructures)
      {
        foreach (Mesh current in soffitStructure.TotalMesh)
        {
          if (!(this.Sprinkler.InRoomPCA == (Region)null) && HaveIntersection(current.Region, this.Sprinkler.InRoomPCA))
          {
            try
            {
              (Dictionary<string, string> Data, DBText? Text) parentInfo = current.ParentInfo;
              // Meshes with neither data nor text add nothing; null Data is treated as an empty
              // dictionary.
              if (parentInfo.Data != null || parentInfo.Text != (Entity)null)
              {
                foreach (KeyValuePair<string, string> keyValuePair in parentInfo.Data ?? new Dictionary<string, string>())
                {
                  if (!this._meshInfo.Item1.ContainsKey(keyValuePair.Key))
                  {
                    this._meshInfo.Item1.Add(keyValuePair.Key, keyValuePair.Value);
                  }
                }
                if (parentInfo.Text != (Entity)null)
                  this._meshInfo.Item2.Add(parentInfo.Text);
              }
            }
            catch (Exception ex)
            {
              this._doc.Editor.WriteMessage("Exception in info: " + ex.Message);
            }
          }
        }
      }
    }

    /// <summary>
    /// Set when Ctrl is held in Sampler or WorldDraw. The next Sampler call shows the dialog
    /// modally and clears the flag.
    /// </summary>
    private bool _showMoreInfo = false;

    /// <summary>
    /// Reads a point, lets jigOptions adjust it, optionally snaps it, and stores it as the
    /// sprinkler position. NoChange for a keyword or an unchanged point skips the rebuild of mesh
    /// info.
    /// </summary>
    protected override SamplerStatus Sampler(JigPrompts prompts)
    {
      if (_showMoreInfo)
      {
        var ee = new InformationForm("More Info", _meshInfo.Item1, Resources.Base_Pendent_Rquired_Icon);
        ee.ShowDialog();
        _showMoreInfo = false;
      }
      JigPromptPointOptions promoptPointOpts = jigOptions.PromoptPointOpts;
      PromptPointResult promptPointResult = prompts.AcquirePoint(promoptPointOpts);
      Point3d point3d;
      switch (promptPointResult.Status)
      {
        case PromptStatus.Keyword:
          return SamplerStatus.NoChange;
        case PromptStatus.OK:
          // With Ctrl held, the sample only flags the info dialog and returns OK without moving
          // the sprinkler.
          if ((Control.ModifierKeys & Keys.Control) > Keys.None)
          {
            _showMoreInfo = true;
            return SamplerStatus.OK;
          }
          point3d = promptPointResult.Value;
          if (this._movingPoint.Equals((object)point3d))
            return SamplerStatus.NoChange;
          // jigOptions can alter the sampled point; its MovingPoint is what gets applied.
          this.jigOptions.JigSampler(point3d);
          point3d = this.jigOptions.MovingPoint;
          // Snapping needs both a non-null center list and the flag, which WorldDraw may have
          // switched off under Shift.
          if (restrictToCenter && this._centerPoints != null)
          {
            this.Sprinkler.Position = RestrictToTileCenter(point3d);
          }
          else
          {
            this.Sprinkler.Position = point3d;
          }
          GetMeshInfo();
          // Stores the applied, possibly snapped, position, which the next sample compares
          // against.
          this._movingPoint = this.Sprinkler.Position;
          return SamplerStatus.OK;
        // Any other status cancels the drag.
        default:
          return SamplerStatus.Cancel;
      }
    }

    /// <summary>
    /// Linear scan for the nearest center. On a tie the first one found is kept. For example, from
    /// (5,0,0) with centers (0,0,0) and (10,0,0), both are 5 away, so (0,0,0) is returned. An empty
    /// list returns the default point (0,0,0).
    /// </summary>
    private Point3d RestrictToTileCenter(Point3d currentPoint)
    {
      double num = double.MaxValue;
      Point3d point3d = new Point3d();
      foreach (Point3d centerPoint in _centerPoints)
      {
        double distance = currentPoint.DistanceTo(centerPoint);
        if (distance < num)
        {
          num = distance;
          point3d = centerPoint;
        }
      }
      return point3d;
    }

    /// <summary>
    /// Clones both regions so BooleanOperation does not change the caller's regions, intersects the
    /// clones, and reports true only for a positive area. Regions that only touch give zero area
    /// and return false. The using blocks dispose both clones.
    /// </summary>
    public static bool HaveIntersection(Region region1, Region region2)
    {
      using (Region region = ((Autodesk.AutoCAD.Runtime.RXObject)region1).Clone() as Region)
      {
        using (Region other = ((Autodesk.AutoCAD.Runtime.RXObject)region2).Clone() as Region)
        {
          region.BooleanOperation(BooleanOperationType.BoolIntersect, other);
          double area = region.Area;
          return region.Area > 0.0;
        }
      }
    }

    /// <summary>
    /// Shift draws coverage and shadow as hatches. Ctrl draws the mesh texts and flags the info
    /// dialog. Otherwise it draws MPolygons, which are kept for disposal. The zone hatches, cooling
    /// sprinklers, extension line, out-of-room PCA, block, shadow info and dimension lines are
    /// drawn for every mode.
    /// </summary>
    protected override bool WorldDraw(Autodesk.AutoCAD.GraphicsInterface.WorldDraw draw)
    {
      Keys modifierKeys = Control.ModifierKeys;
      bool flag1 = (modifierKeys & Keys.Shift) > Keys.None;
      bool flag2 = (modifierKeys & Keys.Control) > Keys.None;
      if (flag1)
      {
        // The second argument to ToHatch is the color index: 240 for uncovered area, 150 for
        // covered, and the region's own color for the shadow.
        if (this.Sprinkler.UncoveredArea != (Region)null && this.Sprinkler.UncoveredArea.Area > 0.0)
        {
          Hatch hatch = Extensions.ToHatch(this.Sprinkler.UncoveredArea, 240, 45);
          draw.Geometry.Draw((Drawable)hatch);
        }
        if (this.Sprinkler.CoveredArea != (Region)null && this.Sprinkler.CoveredArea.Area > 0.0)
        {
          Hatch hatch = Extensions.ToHatch(this.Sprinkler.CoveredArea, 150, 55);
          draw.Geometry.Draw((Drawable)hatch);
        }
        if (this.Sprinkler.TotalShadow != (Region)null && this.Sprinkler.TotalShadow.Area > 0.0)
        {
          Hatch hatch = Extensions.ToHatch(this.Sprinkler.TotalShadow, this.Sprinkler.TotalShadow.ColorIndex, 55);
          if (this.Sprinkler.ShadowInfo != (Polyline)null)
          {
            draw.Geometry.Draw((Drawable)this.Sprinkler.ShadowInfo);
          }
          draw.Geometry.Draw((Drawable)hatch);
        }

        // While Shift is held, the following samples follow the cursor freely instead of snapping.
        restrictToCenter = false;
      }
      else if (flag2)
      {
        _showMoreInfo = true;

        foreach (DBText item in this._meshInfo.Item2)
        {
          draw.Geometry.Draw(item);
        }
      }
      else
      {
        // Disposes the previous frame's MPolygons and empties the lists before new ones are made.
        foreach (MPolygon uncoveredMPolygon in this._uncoveredMPolygons)
          uncoveredMPolygon.Dispose();
        foreach (MPolygon coveredMpolygone in this._coveredMPolygons)
          coveredMpolygone.Dispose();
        foreach (MPolygon shadowMPolygone in this._shadowMPolygones)
          shadowMPolygone.Dispose();
        this._coveredMPolygons.Clear();
        this._uncoveredMPolygons.Clear();
        this._shadowMPolygones.Clear();
        try
        {
          if (this.Sprinkler.UncoveredArea != (Region)null && this.Sprinkler.UncoveredArea.Area > 0.0)
          {
            this._uncoveredMPolygons = Extensions.ToMPolygon(this.Sprinkler.UncoveredArea, 240, 45);
            foreach (MPolygon uncoveredMPolygon in this._uncoveredMPolygons)
              draw.Geometry.Draw((Drawable)uncoveredMPolygon);
          }
          if (this.Sprinkler.CoveredArea != (Region)null && this.Sprinkler.CoveredArea.Area > 0.0)
          {
            this._coveredMPolygons = Extensions.ToMPolygon(this.Sprinkler.CoveredArea, 150, 45);
            foreach (MPolygon coveredMpolygone in this._coveredMPolygons)
              draw.Geometry.Draw((Drawable)coveredMpolygone);
          }
          if (this.Sprinkler.TotalShadow != (Region)null && this.Sprinkler.TotalShadow.Area > 0.0)
          {
            this._shadowMPolygones = Extensions.ToMPolygon(this.Sprinkler.TotalShadow, this.Sprinkler.TotalShadow.ColorIndex, 55);
            foreach (MPolygon shadowMPolygone in this._shadowMPolygones)
              draw.Geometry.Draw((Drawable)shadowMPolygone);
            if (this.Sprinkler.ShadowInfo != (Polyline)null)
            {
              draw.Geometry.Draw((Drawable)this.Sprinkler.ShadowInfo);
            }
          }
        }
        catch (Exception ex)
        {
          // On failure, the uncovered region is kept on Debugger and the method returns true at
          // once, skipping the shared drawing below and leaving restrictToCenter unchanged.
          Debugger.UncoveredArea = this.Sprinkler.UncoveredArea;
          return true;
        }

        // A plain preview turns snapping back on for later samples.
        restrictToCenter = true;
      }
      foreach (INSVObject bravotraObject in this.Sprinkler.NSVObjects)
      {
        if (bravotraObject != null)
        {
          // Restricted and intermediate hatches are drawn only when their regions exist and have
          // non-zero area.
          if (bravotraObject.Zone.RestrictedRegion != (Region)null && bravotraObject.Zone.RestrictedRegion.Area != 0.0)
            draw.Geometry.Draw((Drawable)bravotraObject.Zone.RestrictedHatch);
          if (bravotraObject.Zone.IntermediateRegion != (Region)null && bravotraObject.Zone.IntermediateRegion.Area != 0.0)
            draw.Geometry.Draw((Drawable)bravotraObject.Zone.IntermediateHatch);
        }
      }

      // Draws each sprinkler that ColdSoldering returns for the current sprinkler.
      foreach (var item in _coldSoldering.GetSprinklersThatCoolSprinklerToJigPendent(Sprinkler))
      {
        draw.Geometry.Draw(item);
      }

      if (this.Sprinkler.PCA.SmallRoomExtensionLine != (Line)null)
      {
        draw.Geometry.Draw(Sprinkler.PCA.SmallRoomExtensionLine);
      }
      // The out-of-room part of the PCA is drawn only while it is undisposed and has positive
      // area.
      if ((Entity)this.Sprinkler.OutOfRoomPCA != (Entity)null && !((Entity)this.Sprinkler.OutOfRoomPCA).IsDisposed && this.Sprinkler.OutOfRoomPCA.Area > 0.0)
        draw.Geometry.Draw((Drawable)this.Sprinkler.OutOfRoomPCA);
      draw.Geometry.Draw((Drawable)this.Sprinkler.BlockRef);
      if (this.Sprinkler.TotalShadow != (Region)null && this.Sprinkler.TotalShadow.Area > 0.0 && this.Sprinkler.ShadowInfo != (Polyline)null)
        draw.Geometry.Draw((Drawable)this.Sprinkler.ShadowInfo);
      if ((Entity)this.jigOptions.DimLineA != (Entity)null)
        draw.Geometry.Draw((Drawable)this.jigOptions.DimLineA);
      if ((Entity)this.jigOptions.DimLineB != (Entity)null)
        draw.Geometry.Draw((Drawable)this.jigOptions.DimLineB);
      // With Ctrl held, the mesh texts are also drawn after the shared geometry, and the info
      // dialog is flagged again.
      if (flag2)
      {
        _showMoreInfo = true;
        foreach (DBText item in this._meshInfo.Item2)
        {
          draw.Geometry.Draw(item);
        }

      }
      return true;
    }
  }
}
