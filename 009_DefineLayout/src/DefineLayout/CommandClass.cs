/*
 * Runs the NLD command: it shows a layout dialog once, applies the chosen unit and optional line
 * weight, then loops over the picked action (walls and soffit, beams or columns) until a step ends
 * in Error or Cancel. The dialog writes its choice into the static InputData, and this class reads
 * it from there, both on the first run and each time control returns to the window. The line
 * weight display setting is saved before any work and put back in a finally block, so changes made
 * during the loop last only while the command runs.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using AutomaticBeamRule;
using GardaVik.Beam;
using GardaVik.Column;
using GardaVik.WallSoffit;
using PelnoFen;
using NorbeDor;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GardaVik.Objects;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

[assembly: CommandClass(typeof(DefineLayout.CommandClass))]

namespace DefineLayout
{
    /// <summary>
    /// Holds the command entry point and the action loop; the form field below is the only state
    /// kept between runs of the command.
    /// </summary>
    public class CommandClass
    {
        #region Initialinzing and ruuning the command
        /// <summary>
        /// Stays null until the first accepted dialog; once set, later runs skip the startup dialog
        /// and reuse whatever InputData already holds.
        /// </summary>
        DefineLayoutForm _inputForm;
        /// <summary>
        /// Running the define layout command
        /// </summary>
        [CommandMethod("NLD")]
        public void DefineLayout()
        {
            Document _doc = Application.DocumentManager.MdiActiveDocument;
            Database _db = _doc.Database;
            Editor _editor = _doc.Editor;
            // A failure here is only reported on the command line; the command still goes on to
            // the dialog and actions.
            try
            {
                // Initializing registry
                Initialize.INITIALIZE(Enums.AppsNames.DefineLayout);
            }
            catch (System.Exception e)
            {
                _editor.WriteMessage("\n" + e.Message);
            }
            // Saved here so the finally block can restore the user's own line weight display
            // value, whatever the loop switched it to.
            object _systemLWD = Application.GetSystemVariable("LWDISPLAY");
            // Start Function
            try
            {

                // The first run shows the form and takes its choice; later runs in the same
                // session reuse the values left in InputData. Either way the line weight is applied.
                if (_inputForm == null)
                {
                    _inputForm = CreateNewForm();
                }
                if (_inputForm != null)
                {
                    // Both layers get the same weight; LWDISPLAY is turned on so the weight is
                    // visible while the command runs.
                    if (InputData.UsetLineWeight)
                    {
                        Application.SetSystemVariable("LWDISPLAY", 1);
                        LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
                        LayerUtils.ChangeLineWeight("BRAVOTRASoffit", InputData.LineWeight);
                    }
                }
                // Runs even when the startup dialog was cancelled, starting from the action last
                // stored in InputData.
                TakeAction(InputData.ButtonHandlerResult);
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ex)
            {
                // AutoCAD runtime errors get a message box; any other exception is written to the
                // command line.
                MessageBox.Show(ex.Message, "Define Layout Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (System.Exception ex)
            {
                _editor.WriteMessage("\nerror occured " + ex.Message);
            }
            finally
            {
                Application.SetSystemVariable("LWDISPLAY", _systemLWD);
            }
        }
        #endregion

        #region Take actions

        /// <summary>
        /// Take action accourding to the button user clicked in the first form
        /// </summary>
        /// <param name="action"></param>
        private void TakeAction(ButtonHandlerResult action)
        {
            // Initialize variables
            Editor _editor = Application.DocumentManager.MdiActiveDocument.Editor;
            // Each path that reaches the loop test assigns this, so the starting value only meets
            // definite assignment.
            PromptStatus _returnStatus = PromptStatus.Error;
            // Built once and shared by both column actions across loop passes, so its ShowForm
            // flag is read after each call on the same instance.
            var columnDefiner = new ColumnDefiner(InputData.Unit, true);
            do
            {
                switch (action)
                {
                    default:
                        // Cancel or unsupported action, nothing to do
                        return;

                    // Wall and Soffite
                    case ButtonHandlerResult.WallsAndSoffit:
                        // When no room comes back, the status from the out parameter decides
                        // whether the loop repeats or stops.
                        RoomWalls rw = WallsAndSoffitCreator.Create(out _returnStatus);
                        if (rw == null)
                        {
                            _editor.WriteMessage("\nCould not add walls!");
                            break;
                        }
                        // The soffit search result, not the wall result, decides whether this
                        // action repeats.
                        _returnStatus = BasicSoffitStructureCreator.GetSoffitStructuresInsideRoom(rw);
                        break;

                    // Line Beams
                    case ButtonHandlerResult.DrawLineBeam:
                        if (BeamCreator.Create(out _returnStatus) == null)
                        {
                            _editor.WriteMessage("\nCould not add beam!");
                        }
                        break;

                    // Line Beam
                    case ButtonHandlerResult.SelectBeams:
                        var beamDefiner = new BeamDefiner(InputData.Unit, -1, -1, true);
                        List<Polyline> beamSelection = beamDefiner.SelectBeam();
                        _returnStatus = PromptStatus.OK;
                        // ShowForm means the user asked for the window during selection; Modeless
                        // sends the loop back to the dialog.
                        if (beamDefiner.ShowForm)
                            _returnStatus = PromptStatus.Modeless;
                        else if (beamSelection == null || beamSelection.Count == 0)
                        {
                            _editor.WriteMessage("Could not create beam from selected objects");
                            _returnStatus = PromptStatus.Error;
                        }
                        break;
                    // Draw Column
                    case ButtonHandlerResult.DrawColumns:
                        List<Polyline> drawColumn = columnDefiner.CreateColumn();
                        if (columnDefiner.ShowForm)
                            _returnStatus = PromptStatus.Modeless;
                        // Drawing column is not done (cancelled: no column came back)
                        else if (drawColumn == null || drawColumn.Count == 0)
                        {
                            _editor.WriteMessage("Could not add column!");
                            _returnStatus = PromptStatus.Error;
                        }
                        else
                        {
                            // Only reached with at least one polyline, so the factory never gets
                            // an empty array from this path.
                            ColumnFactory.CreateColumns(drawColumn.ToArray());
                            _returnStatus = PromptStatus.OK;
                        }
                        break;
                    // Select Column
                    case ButtonHandlerResult.SelectColumns:
                        List<Polyline> columnSelection = columnDefiner.SelectColumns();
                        if (columnDefiner.ShowForm)
                            _returnStatus = PromptStatus.Modeless;
                        else if (columnSelection == null || columnSelection.Count == 0)
                        {
                            _editor.WriteMessage("\nCould not select columns from drawing");
                            _returnStatus = PromptStatus.Error;
                        }
                        else
                        {
                            ColumnFactory.CreateColumns(columnSelection.ToArray());
                            _returnStatus = PromptStatus.OK;
                        }
                        break;
                }
                // Modeless means the step handed control back to the window; any other status
                // but Error and Cancel (Esc) repeats the same action.
                if (_returnStatus == PromptStatus.Modeless || action == ButtonHandlerResult.Cancel)//Show main form
                {
                    // A fresh dialog each time, not the cached field, so the user can pick a
                    // different action and settings.
                    DefineLayoutForm form = new DefineLayoutForm();
                    form.ShowDialog();
                    if (form.Ok)//Information is right
                    {
                        if (InputData.UsetLineWeight)
                        {
                            Application.SetSystemVariable("LWDISPLAY", 1);
                            NSVLibUtils.LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
                            NSVLibUtils.LayerUtils.ChangeLineWeight("BRAVOTRASoffit", InputData.LineWeight);
                        }
                        else
                        {
                            // Turned off here when line weight is unchecked; the caller's finally
                            // block still restores the saved value afterwards.
                            Application.SetSystemVariable("LWDISPLAY", 0);
                        }
                        // The new choice replaces the action; since the status is Modeless, the
                        // loop test passes and the new action runs next pass.
                        action = InputData.ButtonHandlerResult;
                    }
                    else// Cancel and return to break command
                        return;

                }
            } while (_returnStatus != PromptStatus.Error && _returnStatus != PromptStatus.Cancel);
        }
        #endregion

        /// <summary>
        /// Ask user the input for the room to insert into drawing
        /// </summary>
        /// <returns>The input form if user clicked ok in the form, null otherwise</returns>
        private DefineLayoutForm CreateNewForm()
        {
            // The action buttons call Hide, which ends ShowDialog; Esc sets Ok false and closes,
            // so this returns null.
            DefineLayoutForm form = new DefineLayoutForm();
            form.ShowDialog();
            if (!form.Ok)
                return null;
            else return form;
        }
    }
}
