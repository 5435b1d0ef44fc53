/*
 * Registers the NPS command. The command ends quietly when the NSV initialization throws.
 * Otherwise it asks whether sizes are Imperial or Metric, stores the answer in the shared
 * InputData.Unit, and only then starts the pipe scheduling. Errors from the prompt or the
 * scheduling are written to the command line instead of escaping the command.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using NorbeDor;
using PelnoFen.Enums;
using System;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Exception = System.Exception;

[assembly: CommandClass(typeof(PipeScheduling.CommandClass))]

namespace PipeScheduling
{
    public class CommandClass
    {
        /// <summary>
        /// Typing NPS sizes the pipes on the hydraulic layers: the unit the sizes are written in, then the
        /// water supply (see PipeSchedulingAssigner.Init).
        /// </summary>
        [CommandMethod("NPS")]
        public void PipeScheduling()
        {
            try
            {
                Initialize.INITIALIZE(AppsNames.NSVTools_Commands);
            }
            catch (Exception)
            {
                return;
            }
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            try
            {
                PromptKeywordOptions unitOptions = new("\nUnit:");
                unitOptions.Keywords.Add("Imperial");
                unitOptions.Keywords.Add("Metric");
                unitOptions.Keywords.Default = "Imperial";
                PromptResult unit = ed.GetKeywords(unitOptions);
                // A cancelled prompt ends the command before InputData.Unit is touched, so the
                // unit from an earlier run stays as it was.
                if (unit.Status != PromptStatus.OK)
                {
                    return;
                }
                // Any keyword other than Imperial is taken as Metric.
                InputData.Unit = unit.StringResult == "Imperial" ? Unit.Imperial : Unit.Metric;

                new PipeSchedulingAssigner().Init();
            }
            catch (Exception ex)
            {
                ed.WriteMessage("\n" + ex.Message);
            }
        }
    }
}
