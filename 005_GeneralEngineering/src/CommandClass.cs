using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime; // Namespace where we find all methods to do with CAD runtime
using acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application; // Shorthand to make the code cleaner
using NorbeDor;
using PelnoFen;
using PelnoFen.Enums;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows.Forms;
using NSVLibUtils;
using ListOfMaterial;
using SprinklerVELRIVIO.Enums;

[assembly: CommandClass(typeof(GeneralEngineering.CommandClass))]

namespace GeneralEngineering
{

    /// <summary>
    /// Command class
    /// </summary>
    public class CommandClass
    {
        /// <summary>
        /// Typing NLOM at the AutoCAD command line runs this method.
        /// </summary>
        [CommandMethod("NLOM")] // tells the .NET compiler and the AutoCAD runtopme that this method is avaikable as a command in AutoCAD
        public void Main()
        {
            // If initialization throws, the command quits quietly and the user sees no message.
            try
            {
                Initialize.INITIALIZE(AppsNames.GruddNivLibV2); // Loads necesssary resources
            }
            catch
            {
                return; // Stops whatever this is for
            }
            try
            {
                // Gets the active document in AutoCAD for us to modify
                var doc = acApp.DocumentManager.MdiActiveDocument;

                #region Layers
                var AllLayerNames = false;
                // Passing false is the all-layer-names flag of LockOrUnlockLayers.
                new LockOrUnlockLayers(doc, AllLayerNames);

                #endregion

                // Creating this object is what prompts the user to pick a window. A null
                // windowPoint means nothing was picked.
                SelectBlockobjId stuff = new();

                #region For window select

                // If the window is empty, then close the box because we dont attempt to find anythign since that could be slow
                if (stuff.windowPoint == null)
                {
                    return;
                }

                // Step 1: Get the commensurate blocks
                var sprinklerBlocks = stuff.GetCommonBlocksInWindow(BlockDefs.GetNSVSprinklerBlocks()); // Get the sprinklers
                // These queries run before the visibility changes below, so they see the drawing
                // as it was picked.
                var valveBlocks = stuff.GetCommonBlocksInWindow(BlockDefs.GetNSVValveBlocks()); // Get the valves
                var _pipes = stuff.GetPipes(); // Get the pipes

                // Step 2 Check countare they bigger than 0
                if (sprinklerBlocks.Count() > 0)
                {
                    // Sprinklers and valves get Show(false) before GetBlocks and Show(true) after.
                    // This keeps them out of the general block list so they are not counted twice.
                    SelectBlockobjId.Show(new ObjectIdCollection(sprinklerBlocks.Select(br => br.ObjectId).ToArray()), false);
                }
                if (valveBlocks.Count() > 0)
                {
                    SelectBlockobjId.Show(new ObjectIdCollection(valveBlocks.Select(br => br.ObjectId).ToArray()), false);
                }

                #endregion

                // Running this between the two Show calls is what keeps it free of sprinklers and
                // valves. Moving it breaks that.
                IEnumerable<BlockReference>? blocks = stuff.GetBlocks();

                if (sprinklerBlocks.Count() > 0)
                {
                    // Restores the sprinklers and valves that were changed above before anything
                    // else can return.
                    SelectBlockobjId.Show(new ObjectIdCollection(sprinklerBlocks.Select(br => br.ObjectId).ToArray()), true);
                }
                if (valveBlocks.Count() > 0)
                {
                    SelectBlockobjId.Show(new ObjectIdCollection(valveBlocks.Select(br => br.ObjectId).ToArray()), true);
                }
                
                //Get all blocks, if it is null, then stop

                if (blocks == null)
                {
                    return;
                }

                // Each table is built even when its list is empty, but only non-empty lists become
                // forms below.
                List<Dictionary<string, string>>? blocksTable = CountBlocks.GetBlocksTable(blocks);
                List<Dictionary<string, string>>? sprinklersTable = CountBlocks.GetBlocksTable(sprinklerBlocks);
                List <Dictionary<string, string>>? valvesTable = CountBlocks.GetBlocksTable(valveBlocks);
                List<Dictionary<string, string>> pipesTable = CountBlocks.GetPipeTable(_pipes);


                // The Blocks, Sprinklers and Devices tables all use GetSprinklerTable. The names
                // here have to match the cases in ChooseTableForms.
                TableShit.NSVTable blockTable = TableGenerator.GetSprinklerTable(blocksTable, "Blocks");
                TableShit.NSVTable sprinklerTable = TableGenerator.GetSprinklerTable(sprinklersTable, "Sprinklers");
                TableShit.NSVTable deviceTable = TableGenerator.GetSprinklerTable(valvesTable, "Devices");
                TableShit.NSVTable pipeTable = TableGenerator.GetPipeTable(pipesTable, "Pipes");

                // Create a form, feed in a table, specify the outputs

                var exportType = ExportResult.ChooseExportType();

                // The text height is asked whenever a table goes into the drawing

                var measerment = 0d;

                if (exportType == ExportType.InCAD || exportType == ExportType.Both)
                {
                    // A text height of 0 is taken as a cancel, so the whole command stops before
                    // any form or export is made.
                    measerment = InsertTable.GetTextHeight();
                    if (measerment == 0)
                    {
                        return;
                    }
                }

                // Export is handled inside CreateTable, so a drawing-only run gets no form back and never
                // shows the chooser.
                var forms = new List<FormTable>();
                // Simple If statements to make the rest of the  use cases
                if (blocks.Count() > 0)
                {
                    forms.Add(ExportResult.CreateTable(blockTable, exportType, measerment));
                }
                if (sprinklerBlocks.Count() > 0)
                {
                    forms.Add(ExportResult.CreateTable(sprinklerTable, exportType, measerment));
                }

                if (valveBlocks.Count() > 0)
                {
                    forms.Add(ExportResult.CreateTable(deviceTable, exportType, measerment));

                }

                if (_pipes.Count() > 0)
                {
                    forms.Add(ExportResult.CreateTable(pipeTable, exportType, measerment));
                }
                if (forms.Count() > 0)
                {
                    if (exportType == ExportType.Form || exportType == ExportType.Both)
                    {
                        // ShowDialog blocks until the chooser closes, and closing it also closes
                        // the table forms it opened.
                        new ChooseTableForms(forms).ShowDialog();
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        //SImply the same thas above, but for unit coversion
        // This lets me reuse alot of the same things, ie initialization
        // DOnt bother with any unnecesssary logic
        [CommandMethod("NCV")]
        public void NSVUnitConvertor()
        {
            // Runs the same initialization as NLOM, and quits without a message if it fails.
            try
            {
                Initialize.INITIALIZE(AppsNames.GruddNivLibV2);
            }
            catch
            {
                return;
            }
            var unitConvForm = new UnitConvertor();
            // A modeless form lets the user keep working in the drawing while the converter stays
            // open.
            unitConvForm.Show(); // Shows the unit converter as a non modal form
        }
    }
}
