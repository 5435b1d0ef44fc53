/*
 * Runs an interactive AutoCAD drag that places sprinklers and redraws their coverage preview as
 * the cursor moves. Move repeatedly calls Editor.Drag with this jig, and AutoCAD calls Sampler to
 * take each cursor point and WorldDraw to paint the preview. Sampler moves _sprinkler, stores
 * _movingPoint and refreshes _coldSoldering. WorldDraw then draws covered and uncovered regions,
 * zone hatches, the _coldSoldering results, dimension lines and the block. Move handles the
 * outcome of each drag: keywords, appending the sprinkler on a pick, or ending on cancel. A Ctrl
 * press seen in WorldDraw sets _showInfoForm, and the next Sampler call opens the info dialog.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using AutomaticBeamRule;
using AutomaticBeamRule.Models;
using JigWithDimension;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using GardaVik.Objects;
using System.Collections.Generic;
using System.Windows.Forms;
using AutomaticBeamRule.ObstructionObjects;
using static Design_Assistant.Extensions;

namespace AutomaticBeamRule
{
    public class JigPendantSprinkler : DrawJig
    {
        /// <summary>
        /// Replaced by a clone at the start of every drag, so the instance appended on a pick is
        /// not moved by later samples.
        /// </summary>
        private Sprinkler _sprinkler { get; set; }
        /// <summary>
        /// Rebuilt on every WorldDraw; the previous frame's polygons are disposed before the lists
        /// are refilled.
        /// </summary>
        private List<MPolygon> _uncoveredMPolygons = new List<MPolygon>();
        private List<MPolygon> _coveredMPolygons = new List<MPolygon>();
        /// <summary>
        /// Shared by Move, Sampler and WorldDraw: it supplies the point prompt options, the
        /// adjusted moving point, the dimension lines and the Cancel flag.
        /// </summary>
        private JigOptionCreator _jigOptCreator { get; set; } = new JigOptionCreator();

        private Autodesk.AutoCAD.ApplicationServices.Document _doc;
        /// <summary>
        /// Last accepted cursor position; Sampler compares each new point against it to detect that
        /// the cursor has not moved.
        /// </summary>
        private Point3d _movingPoint = Point3d.Origin;
        /// <summary>
        /// Set by WorldDraw while Ctrl is held, or by Sampler on an unmoved Ctrl sample; consumed
        /// and cleared at the start of the next Sampler call.
        /// </summary>
        private bool _showInfoForm = false;
        private ColdSoldering _coldSoldering;

        public JigPendantSprinkler(Autodesk.AutoCAD.ApplicationServices.Document doc, Sprinkler sprinkler)
        {
            _sprinkler = sprinkler;
            _jigOptCreator = new JigOptionCreator();
            _doc = doc;
        }

        /// <summary>
        /// Returns true only for the "S" keyword and false after a cancel or a failed keyword;
        /// other exceptions are reported and rethrown.
        /// </summary>
        public bool Move()
        {
            EntityAppender entAppender = new EntityAppender(_doc.Database);
            object orgLayer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER");
            // New entities go to the BRAVOTRALayout layer during the jig. The finally block restores
            // the user's layer on every exit, including the early returns.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CLAYER", "BRAVOTRALayout");
            try
            {
                // Set only in the cancel branch, and only when _jigOptCreator still reports Cancel
                // after JigCancel.
                bool check = false;
                do
                {
                    using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = _doc.TransactionManager.StartTransaction())
                    {
                        // Each new clone starts at the last accepted point, so after a pick the
                        // next sprinkler continues from where the previous one was dropped.
                        _sprinkler = _sprinkler.Clone() as Sprinkler;
                        _sprinkler.Position = _movingPoint;
                        // A fresh instance per drag keeps results computed during an earlier drag
                        // from being drawn again.
                        _coldSoldering = new ColdSoldering(null);
                        // Blocks while AutoCAD calls Sampler and WorldDraw, until the user picks a
                        // point, types a keyword, presses Enter or cancels.
                        PromptResult res = _doc.Editor.Drag(this);
                        switch (res.Status)
                        {
                            case PromptStatus.Keyword:
                                #region Check the input keywords
                                try
                                {
                                    Autodesk.AutoCAD.DatabaseServices.Polyline beamPolyline = new Autodesk.AutoCAD.DatabaseServices.Polyline();
                                    switch (res.StringResult)
                                    {
                                        case "S": //Switch
                                            // Leaving the using block here disposes the
                                            // transaction without a commit; the finally block
                                            // still restores CLAYER.
                                            return true;
                                        case "RC":
                                        case "RB":
                                        case "W":
                                        case "L":
                                        case "B":
                                        case "C":
                                            // Committed so the obstruction entities stay in the
                                            // drawing; the loop then starts a new drag.
                                            ObstructionCreatorFromKeywords.BasedOnKeyword(res.StringResult);
                                            tr.Commit();
                                            break;
                                        case "E": //Edit
                                        case "F": //Flow
                                            // This branch does not commit, so the transaction is
                                            // disposed at the end of the using block without being
                                            // committed.
                                            _doc.Database.TransactionManager.QueueForGraphicsFlush();
                                            _jigOptCreator.JigKeyword(res.StringResult, tr, _sprinkler);
                                            break;
                                        case "O": //Objects
                                            // Rebuilds the objects and then repopulates both
                                            // singleton collections before committing, so later
                                            // samples see the new objects.
                                            ObjectsDefiner objsDefiner = new ObjectsDefiner(InputData.Unit);
                                            objsDefiner.CreateObjectsWithoutWall();
                                            NSVObjectCollection nsv = NSVObjectCollection.GetInstance();
                                            ObstructionObjectCollection obs = ObstructionObjectCollection.GetInstance();
                                            obs.Populate();
                                            nsv.Populate();
                                            tr.Commit();
                                            break;
                                        default:
                                            break;
                                    }
                                }
                                catch (System.Exception)
                                {
                                    // Any failure while handling a keyword ends the whole Move
                                    // with false.
                                    tr.Abort();
                                    return false;
                                }
                                #endregion

                                break;
                            case PromptStatus.OK:
                                // The loop continues after a pick, so the user can place several
                                // sprinklers in one Move call.
                                entAppender.Append(_sprinkler, _jigOptCreator);
                                _jigOptCreator.JigOK();
                                tr.Commit();

                                break;
                            case PromptStatus.None:
                            case PromptStatus.Cancel:
                                // JigCancel decides whether the cancel really ends the loop; if
                                // Cancel stays false, another drag starts. Enter (None) takes the
                                // same path.
                                _jigOptCreator.JigCancel();
                                if (_jigOptCreator.Cancel)
                                {
                                    tr.Abort();
                                    check = true;
                                }
                                break;
                            default:
                                break;
                        }
                    }
                } while (!check);
            }
            catch (System.Exception e)
            {
                _doc.Editor.WriteMessage("\nerror occured" + e.Message);
                throw e;
            }
            finally
            {
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CLAYER", orgLayer);
            }

            // Reached only after a confirmed cancel has set check.
            return false;
        }

        /// <summary>
        /// Returns NoChange when the point is unchanged or lies inside a column; WorldDraw is
        /// skipped then. OK triggers a redraw.
        /// </summary>
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            // The dialog is opened here rather than in WorldDraw, which only sets the flag.
            if (_showInfoForm)
            {
                if (_sprinkler.NSVObject != null)
                {
                    var m = _sprinkler.NSVObject.Message;
                    // Assigning by key keeps one entry for this title, for example when the
                    // dialog is opened a second time for the same sprinkler.
                    _sprinkler.BeamInfo[m.Title] = m.Content;
                }

                // ShowDialog is modal, so the drag pauses until the dialog is closed; the flag is
                // cleared afterwards so it opens only once.
                new Design_Assistant.InformationForm("More Info", _sprinkler.BeamInfo, AutomaticBeamRule.Properties.Resources.Beam_And_Column_L).ShowDialog();
                _showInfoForm = false;
            }

            var jPrompPoint = _jigOptCreator.PromoptPointOpts;
            // NullResponseAccepted lets Enter end the drag with PromptStatus.None, which Move
            // handles like a cancel.
            jPrompPoint.UserInputControls =
                UserInputControls.NullResponseAccepted |
                UserInputControls.NoNegativeResponseAccepted;

            PromptPointResult res = prompts.AcquirePoint(jPrompPoint);
            switch (res.Status)
            {
                case PromptStatus.Other:
                    return SamplerStatus.NoChange;
                case PromptStatus.Cancel:
                    return SamplerStatus.Cancel;
                case PromptStatus.OK:
                    // With an unmoved cursor, Ctrl forces OK so a redraw happens with the flag
                    // set; otherwise NoChange avoids a redundant redraw.
                    if (_movingPoint.Equals(res.Value))
                    {
                        bool showToggleMore = (Control.ModifierKeys & Keys.Control) > 0;
                        if (showToggleMore)
                        {
                            _showInfoForm = true;
                            return SamplerStatus.OK;
                        }
                        return SamplerStatus.NoChange;
                    }

                    // The raw point is passed in, but the position used below is read back from
                    // MovingPoint, which can differ from it.
                    _jigOptCreator.JigSampler(res.Value);
                    // A point inside a column is rejected, and the sprinkler keeps its previous
                    // position.
                    if (!_sprinkler.IsInsideColumn(res.Value))
                    {
                        Point3d movinPoint = _jigOptCreator.MovingPoint; //[ORTHOMODE SUPORT]
                        _sprinkler.Position = movinPoint;
                        // Recomputed on every accepted move, so WorldDraw always shows results for
                        // the current position.
                        _coldSoldering.FindCriticalSprinklers(_sprinkler);
                        _movingPoint = movinPoint;
                        return SamplerStatus.OK;
                    }
                    else
                    {
                        return SamplerStatus.NoChange;
                    }
                default:
                    return SamplerStatus.Cancel;
            }
        }

        /// <summary>
        /// Returning true tells AutoCAD that everything was drawn here and no ViewportDraw pass is
        /// needed.
        /// </summary>
        protected override bool WorldDraw(WorldDraw draw)
        {
            bool showToggleMore = (Control.ModifierKeys & Keys.Control) > 0;

            // Releases the previous frame's temporary polygons so they do not pile up across
            // redraws.
            foreach (var item in _uncoveredMPolygons)
                item.Dispose();

            foreach (var item in _coveredMPolygons)
                item.Dispose();

            _coveredMPolygons.Clear();
            _uncoveredMPolygons.Clear();

            // The regions are converted again each frame because they change with the sprinkler's
            // position.
            _coveredMPolygons = _sprinkler.CoveredRegion.ToMPolygon(150, 55);
            foreach (var item in _coveredMPolygons)
                draw.Geometry.Draw(item);

            _uncoveredMPolygons = _sprinkler.UncoveredRegion.ToMPolygon(240, 45);
            foreach (var item in _uncoveredMPolygons)
                draw.Geometry.Draw(item);

            if (_sprinkler.NSVObject != null)
            {

                // A zone hatch is drawn only when its region exists and has non-zero area.
                if (_sprinkler.NSVObject.Zone.RestrictedRegion != null && _sprinkler.NSVObject.Zone.RestrictedRegion.Area != 0)
                    draw.Geometry.Draw(_sprinkler.NSVObject.Zone.RestrictedHatch);
                if (_sprinkler.NSVObject.Zone.IntermediateRegion != null && _sprinkler.NSVObject.Zone.IntermediateRegion.Area != 0)
                    draw.Geometry.Draw(_sprinkler.NSVObject.Zone.IntermediateHatch);
            }

            if (_coldSoldering != null)
            {
                foreach (Autodesk.AutoCAD.DatabaseServices.Entity item in _coldSoldering.Result)
                {
                    draw.Geometry.Draw(item);
                }
            }


            if (_jigOptCreator.DimLineA != null)
                draw.Geometry.Draw(_jigOptCreator.DimLineA);

            if (_jigOptCreator.DimLineB != null)
                draw.Geometry.Draw(_jigOptCreator.DimLineB);

            draw.Geometry.Draw(_sprinkler.BlockReference);

            // While Ctrl is held the beam labels are shown, and the flag set here makes the next
            // Sampler call open the info dialog.
            if (showToggleMore)
            {
                _showInfoForm = true;
                foreach (DBText item in _sprinkler.BeamLables)
                    draw.Geometry.Draw(item);
            }

            return true;
        }
    }
}
