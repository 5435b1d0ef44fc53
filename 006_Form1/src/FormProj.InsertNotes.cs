/*
 * Turns the form's inputs into one AutoCAD MText of fire-protection notes and hands it to
 * CommandClass.showMtext when the insert button is clicked. The click first makes sure fileToSave
 * holds a path, asking with a save dialog if needed, and calls updateJSON. Only then does it check
 * the four header heights and build the Contents string section by section: title, scope, building
 * details, the residential and hazard-class design areas, water supply, materials and excluded
 * items. Every failed check shows a message box and returns, which leaves the form open and the
 * drawing unchanged, but the JSON save has already happened by then. The class member exist is
 * reused as a write-once flag for shared headings and is reset before the water-supply section and
 * before each material table, so those resets must keep their places. Only after the font style
 * check does the code close the form, store JigStatus, fontStyle and Result, commit the
 * transaction and call showMtext while the document is locked.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Form1
{
    public partial class FormProj : System.Windows.Forms.Form
    {
        /// <summary>
        /// Builds the fire-protection notes from the form and hands them to CommandClass.showMtext.
        /// The inputs are saved to JSON before the text is built, so any validation return below
        /// still leaves the saved file updated.
        /// </summary>
        private void insertButton_Click(object sender, EventArgs e)
        {
            //create get file path for save data

            if (fileToSave == null)
            {
                // The folder creation and the dialog share one try block, so a failure in either
                // one skips the rest of the block. fileToSave is assigned only inside this block,
                // and only from a dialog file name that is not empty.
                try{
                    // Creates the save folder if needed, so the dialog can open in it.
                    string folderPath = _filePath;
                    // _filePath serves both as the folder to create and as the dialog's starting
                    // folder, so both steps see the same location.
                    if(!Directory.Exists(folderPath)){
                        // Directory.CreateDirectory also creates any missing parent folders along
                        // the path, so a nested _filePath needs only this one call.
                        Directory.CreateDirectory(folderPath);
                    }
                    // A new dialog is built on each click that still has no save path. Once
                    // fileToSave is set, later clicks skip this whole block and go straight to the
                    // save.
                    System.Windows.Forms.SaveFileDialog saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();

                    // Set the initial directory to the save folder
                    saveFileDialog1.InitialDirectory = _filePath;

                    // The filter has a single entry, so the dialog lists only .json files and
                    // offers no other file type to pick.
                    saveFileDialog1.Filter = "json (*.json)|*.json";
                    saveFileDialog1.Title = "Save File";
                    
                    // The dialog result is not checked. Cancelling leaves FileName empty, so the
                    // else branch runs and fileToSave stays null.
                    saveFileDialog1.ShowDialog();
                    // When the user confirms a name, FileName holds the full path chosen in the
                    // dialog, not just the typed name, and that full path is what fileToSave
                    // keeps.
                    if (saveFileDialog1.FileName != "")
                    {
                        // fileToSave is a member of the form, so this path outlives the click. The
                        // dialog is not shown again while the member stays set.
                        fileToSave = saveFileDialog1.FileName;
                    }else{
                        // This is an error box with a single OK button. The user has to press
                        // insert again to get a new save dialog.
                        System.Windows.Forms.MessageBox.Show("Try again!", "ERROR", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }    
                }
                catch{
                    // Any exception from creating the folder or showing the dialog ends up here.
                    // fileToSave is then still null, so nothing is inserted.
                    System.Windows.Forms.MessageBox.Show("Please Save Your Layout First !", "Warning", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                }
            }
            // Runs only once a file path exists. If the user cancelled the dialog, the click ends
            // without touching the drawing.
            if (fileToSave != null) 
                {
                    //Save Data
                    try{
                        // A failed save is reported but does not stop the insert; the notes are
                        // still built and placed.
                        updateJSON();
                    }catch{
                        // The bare catch takes every exception type thrown by updateJSON. The
                        // message shown is the same whichever exception was thrown.
                        System.Windows.Forms.MessageBox.Show("File can not save on your Computer", "ERROR", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }

                    // Works on whichever drawing is active when the button is pressed.
                    Autodesk.AutoCAD.ApplicationServices.Document mydoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
                    // The database supplies the BlockTableId read below and the TransactionManager
                    // that starts myT.
                    Autodesk.AutoCAD.DatabaseServices.Database db = mydoc.Database;
                    var ed = mydoc.Editor;
                    

                    // This transaction only reads the block table. Adding the MText to the drawing
                    // is left to CommandClass.showMtext.
                    using (var myT = db.TransactionManager.StartTransaction())
                    {
                        // Opening the table ForRead inside myT ties it to this transaction. The
                        // transaction is committed near the end of the method, just before
                        // showMtext is called.
                        var br = (Autodesk.AutoCAD.DatabaseServices.BlockTable)myT.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead);

                        // These seven values get assigned only after all four text boxes pass the
                        // checks below, because every failing check returns first. The header
                        // heights come straight from the boxes, and the three ratios are derived
                        // from Header2, Header3 and Header4.
                        double fontHegidht1;
                        double fontHegidht2;
                        double fontHegidht3;
                        double fontHegidht4;
                        double fontratio1;
                        double fontratio2;
                        double fontratio3;

                        // TryParse with a discarded result only tests the text, and the number is
                        // parsed again as a double further down. Empty text gets the fill-out
                        // message. Any other text that does not parse, such as letters or only
                        // spaces, gets the should-be-a-number message. Any number passes, 0 and
                        // negative values included, because no range is checked.
                        if(!float.TryParse(fontheight1TextBox.Text, out _)){
                            // Only the exact empty string counts as missing. A box holding a
                            // single space is treated as a non-number instead.
                            if(fontheight1TextBox.Text == ""){
                                System.Windows.Forms.MessageBox.Show("Please fill out [Header1 Text Height] in [Setting] Tab !", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                // Returning here happens before any MText is created, so nothing
                                // is inserted and the form stays open for a correction.
                                return;
                            }else{
                                System.Windows.Forms.MessageBox.Show("[Header1 Text Height] in [Setting] Tab should be a number!", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }
                        }
                        // Header2 sets the size of the main section headings and is the source of
                        // fontratio1, the height of the blank lines that follow those headings.
                        if(!float.TryParse(fontheight2TextBox.Text, out _)){
                            if(fontheight2TextBox.Text == ""){
                                System.Windows.Forms.MessageBox.Show("Please fill out [Header2 Text Height] in [Setting] Tab !", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }else{
                                System.Windows.Forms.MessageBox.Show("[Header2 Text Height] in [Setting] Tab should be a number!", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }
                        }
                        // Header3 sets the size of every AREAS INCLUDED subheading and is the
                        // source of fontratio2.
                        if(!float.TryParse(fontheight3TextBox.Text, out _)){
                            if(fontheight3TextBox.Text == ""){
                                System.Windows.Forms.MessageBox.Show("Please fill out [Header3 Text Height] in [Setting] Tab !", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }else{
                                System.Windows.Forms.MessageBox.Show("[Header3 Text Height] in [Setting] Tab should be a number!", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }
                        }
                        // Header4 becomes the base TextHeight of the whole MText. It also sizes
                        // the CODE REFERENCES and STORAGE CRITERIA subheadings and is the source
                        // of fontratio3.
                        if(!float.TryParse(fontheight4TextBox.Text, out _)){
                            if(fontheight4TextBox.Text == ""){
                                System.Windows.Forms.MessageBox.Show("Please fill out [Header4 Text Height] in [Setting] Tab !", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }else{
                                System.Windows.Forms.MessageBox.Show("[Header4 Text Height] in [Setting] Tab should be a number!", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                return;
                            }
                        }
                        // Safe to convert here because all four texts passed the TryParse checks
                        // above.
                        fontHegidht1 = Convert.ToDouble(fontheight1TextBox.Text);
                        fontHegidht2 = Convert.ToDouble(fontheight2TextBox.Text);
                        fontHegidht3 = Convert.ToDouble(fontheight3TextBox.Text);
                        // Only the value from fontheight4TextBox becomes a property of the MText.
                        // The other three heights appear only inside \H codes written into the
                        // contents string.
                        fontHegidht4 = Convert.ToDouble(fontheight4TextBox.Text);
                        // Derived heights for the blank-line groups that follow headings, so
                        // spacing scales with the header size. For example, Header2 = 3.72 gives
                        // fontratio1 = 2, and Header3 = 2.4 gives fontratio2 = 1.
                        fontratio1 = fontHegidht2/1.86;
                        // With Header3 = 3.6 this gives 3.6 / 2.4 = 1.5. fontratio2 sets the
                        // blank-line groups after AREAS INCLUDED, CODE REFERENCES and STORAGE
                        // CRITERIA, and after each material subheading. double.ToString() uses the
                        // current culture, so the decimal separator written after \H follows the
                        // machine's settings.
                        fontratio2 = fontHegidht3/2.4;
                        // For example, Header4 = 4 gives fontratio3 = 1. This ratio is used after
                        // each material line.
                        fontratio3 = fontHegidht4/4;

                        // START DEFINE OUR MTEXT CONTENTS

                        Autodesk.AutoCAD.DatabaseServices.MText ourMText = new Autodesk.AutoCAD.DatabaseServices.MText();
                        // Header4 is the base height of the whole MText. Every other size is set
                        // inline with \H inside a brace group, which limits the change to that
                        // group.
                        ourMText.TextHeight = fontHegidht4; // --> Use the fixed text height
                        // Uses only the RGB part of the chosen color.
                        ourMText.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(colorDialog1.Color.R,colorDialog1.Color.G,colorDialog1.Color.B);
                        // In the contents string, {\L...} underlines a span and \H sets the height
                        // until the closing brace. Every heading below uses this pattern, followed
                        // by a small-height group that holds the blank lines.
                        ourMText.Contents = "{\\B\\L\\H" + fontHegidht1.ToString() + "FIRE PROTECTION NOTES:}{\\H" + fontratio1.ToString() + "\n\n}";
                        
                       // PROJECT DESCRIPTION

                        if(DesigningCheckBox.Checked || installingCheckBox.Checked){
                            // Both groups need a tick. With DESIGNING ticked but no system type,
                            // or a system type but neither task, the whole scope section is left
                            // out without a message, heading and area sentence included.
                            if(wetCheckBox.Checked || dryCheckBox.Checked || preactionCheckBox.Checked || delugeCheckBox.Checked){
                                //  Program here must check about checkboxes and base on that you create your project text
                                ourMText.Contents += "{\\L\\H" + fontHegidht2.ToString() + "PROJECT SCOPE OF WORK:}{\\H" + fontratio1.ToString() + "\n\n}";
                                // Joins the ticked tasks. For example, both ticked gives "THIS
                                // PROJECT CONSISTS OF DESIGNING & INSTALLING".
                                ourMText.Contents += "THIS PROJECT CONSISTS OF" + (DesigningCheckBox.Checked ? " DESIGNING" : "") + ((DesigningCheckBox.Checked && installingCheckBox.Checked) ? " &" : "") + (installingCheckBox.Checked ? " INSTALLING" : "");
                                // An "&" is added only between neighbouring ticked types. Wet and
                                // dry gives "A WET & DRY SPRINKLER SYSTEM IN", while wet and
                                // preaction gives "A WET  PREACTION ..." with no "&".
                                ourMText.Contents += " A " + (wetCheckBox.Checked ? "WET " : "") + ((wetCheckBox.Checked && dryCheckBox.Checked) ? "&" : "") + (dryCheckBox.Checked ? " DRY " : "") + ((dryCheckBox.Checked && preactionCheckBox.Checked) ? "&" : "") + (preactionCheckBox.Checked ? " PREACTION " : "") + ((preactionCheckBox.Checked && delugeCheckBox.Checked) ? "&" : "") + (delugeCheckBox.Checked ? " DELUGE" : "") + " SPRINKLER SYSTEM IN ";
                                // Trace with DESIGNING and INSTALLING ticked, only WET,
                                // newBuildingRadio on and area 5000 in imperial: the text reads
                                // THIS PROJECT CONSISTS OF DESIGNING & INSTALLING A WET  SPRINKLER
                                // SYSTEM IN A NEW 5000 SQ.FT(...) RESIDENTIAL, then a line break
                                // and BUILDING. The bracket holds the result of SqftToSqm on the
                                // raw text. Any state other than newBuildingRadio checked prints
                                // EXISTING. With the area box empty, the sentence stops after NEW
                                // or EXISTING.
                                ourMText.Contents += "A " + (newBuildingRadio.Checked ? "NEW " : "EXISTING ");
                                // The area sentence is added only when an area is entered. The
                                // converted value comes from SqftToSqm or SqmToSqft on the raw
                                // text, depending on the unit radio. The occupancy wording
                                // "RESIDENTIAL BUILDING" is fixed.
                                ourMText.Contents += (scopeAreaTextBox.Text.ToUpper() != "" ? (scopeAreaTextBox.Text.ToUpper() + (imperialRadio.Checked ? " SQ.FT(" + SqftToSqm(scopeAreaTextBox.Text) + " SQ.M)" : " SQ.M(" + SqmToSqft(scopeAreaTextBox.Text) + "SQ.FT)") + " RESIDENTIAL \nBUILDING") : "");

                            }

                        }
                        

                        // BUILDING DESCRIPTION

                        if(descriptionTextBox.Text.ToUpper() != "" || storeyTextBox.Text.ToUpper() != "" || heightTextBox.Text.ToUpper() != "" || constructionTextBox.Text.ToUpper() != "" || OccupancyTextBox.Text.ToUpper() != ""){
                            // The heading appears only if at least one detail field has text. The
                            // lines below each skip their own empty field.
                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "BUILDING DETAILS:}{\\H" + fontratio1.ToString() + "\n\n}";
                        }

                        // Each building-detail line stands alone. An empty box adds nothing. A
                        // filled box adds its label, three spaces, the upper-cased text and a
                        // blank line, so filling only the storey box gives the heading plus that
                        // one line.
                        ourMText.Contents += (descriptionTextBox.Text.ToUpper() != "" ? "BUILDING DESCRIPTION:   " + descriptionTextBox.Text.ToUpper() + "\n\n" : "");
                        // ToUpper is applied both in the emptiness test and in the output, so the
                        // printed value is upper case whatever the user typed.
                        ourMText.Contents += (storeyTextBox.Text.ToUpper() != "" ? "BUILDING STOREY:   " + storeyTextBox.Text.ToUpper() + "\n\n" : "");
                        // Height is shown in the entered unit, followed by the other unit from
                        // FtToM or MToFt.
                        ourMText.Contents += (heightTextBox.Text.ToUpper() != "" ? "BUILDING HEIGHT:   " + heightTextBox.Text.ToUpper() + (imperialRadio.Checked ? " FT(" + FtToM(heightTextBox.Text) + " M)" : " M(" + MToFt(heightTextBox.Text) + "FT)") + " " + "\n\n" : "");
                        // Construction and occupancy are printed as typed, upper-cased and with no
                        // unit conversion, unlike the height line above.
                        ourMText.Contents += (constructionTextBox.Text.ToUpper() != "" ? "BUILDING CONSTRUCTION:   " + constructionTextBox.Text.ToUpper() + "\n\n" : "");
                        // The occupancy line is the last building detail. The next section writes
                        // its own heading, which opens with line breaks of its own.
                        ourMText.Contents += (OccupancyTextBox.Text.ToUpper() != "" ? "OCCUPANCY GROUP BASED ON LOCAL BUILDING CODE :   " + OccupancyTextBox.Text.ToUpper() + "\n\n" : "");

                        // Section, figure and table numbers quoted in the hazard criteria depend
                        // on the NFPA 13 edition selected.
                        string nfpaFigure = "";
                        // These strings start empty and are always overwritten by one branch of
                        // the edition test below, so they are never used while empty.
                        string nfpaSection = "";
                        string nfpaTable = "";
                        string nfpaSectionb = "";
                        string nfpaSectionc = "";    
                        // nfpaCondition holds whole bullet lines joined by line breaks, with no
                        // trailing line break. The NFPA 13 residential text appends it last.
                        string nfpaCondition = "";

                        // The edition is matched on the combo box text with exact string equality.
                        // An empty box, or any edition text other than the three listed, falls
                        // into the final else branch.
                        if(NFPA13ComboBox.Text == "2013"){
                            // 2013 and 2016 set identical figure, section and table numbers. They
                            // differ only in nfpaCondition, which has two bullet lines here and
                            // three in the 2016 branch.
                            nfpaFigure = "11.2.3.1.1";
                            nfpaSection = "11.2.3.2.3";
                            nfpaTable = "11.2.3.1.2";
                            nfpaSectionb = "11.3.1.1";
                            nfpaSectionc = "11.3.1.3";
                            nfpaCondition = "-   IN ACCORDANCE WITH MINIMUM FLOW RATE INDICATED IN INDIVIDUAL  LISTING\n-   CALCULATED BASED ON DELIVERY A MINIMUM OF 0.1 USGPM / FT2/ OVER THE DESIGN AREA IN ACCORDANCE WITH THE PROVISION OF 8.5.2.1";

                        }else if(NFPA13ComboBox.Text == "2016"){
                            // The 2016 values repeat the 2013 numbers one for one. Only the
                            // condition text below changes between the two editions.
                            nfpaFigure = "11.2.3.1.1";
                            nfpaSection = "11.2.3.2.3";
                            nfpaTable = "11.2.3.1.2";
                            nfpaSectionb = "11.3.1.1";
                            nfpaSectionc = "11.3.1.3";
                            nfpaCondition = "-   IN ACCORDANCE WITH MINIMUM FLOW RATE INDICATED IN INDIVIDUAL  LISTING\n-   IN ROOMS OR COMPARTMENTS  GREATER  THAN 800 FT2/ CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE DESIGN AREA IN ACCORDANCE WITH THE PROVISIONS OF 8.5.2.1\n-   IN ROOMS OR COMPARTMENTS 800 FT2/  OR LESS CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE ROOM  OR  THE COMPARTMENT USING THE AREA OF THE ROOM DIVIDED  BY THE NUMBER OF SPRINKLERS IN THE ROOM.";

                        }else if(NFPA13ComboBox.Text == "2019"){
                            // The 2019 branch and the final else share the nfpaCondition text word
                            // for word but use different subsection numbers: 19.3 and 19.4 here,
                            // against 19.2 and 19.3 below.
                            nfpaFigure = "19.3.3.1.1";
                            nfpaSection = "19.3.3.2.3";
                            nfpaTable = "19.3.3.1.2";
                            nfpaSectionb = "19.4.1.1";
                            nfpaSectionc = "19.4.1.3";
                            nfpaCondition = "-   IN ACCORDANCE WITH MINIMUM FLOW RATE INDICATED IN INDIVIDUAL  LISTING\n-   IN ROOMS OR COMPARTMENTS  GREATER  THAN 800 FT2/ CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE DESIGN AREA IN ACCORDANCE WITH THE PROVISIONS OF 9.5.2.1\n-   IN ROOMS OR COMPARTMENTS 800 FT2/  OR LESS CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE ROOM  OR  THE COMPARTMENT USING THE AREA OF THE ROOM DIVIDED  BY THE NUMBER OF SPRINKLERS IN THE ROOM.";

                        }else{
                            // These are the defaults for any edition text not matched above.
                            // nfpaFigure, nfpaSection and nfpaTable feed the hazard-class code
                            // references. nfpaSectionb, nfpaSectionc and nfpaCondition feed only
                            // the NFPA 13 residential references.
                            nfpaFigure = "19.2.3.1.1";
                            nfpaSection = "19.2.3.2.3";
                            nfpaTable = "19.2.3.1.2";
                            nfpaSectionb = "19.3.1.1";
                            nfpaSectionc = "19.3.1.3";
                            nfpaCondition = "-   IN ACCORDANCE WITH MINIMUM FLOW RATE INDICATED IN INDIVIDUAL  LISTING\n-   IN ROOMS OR COMPARTMENTS  GREATER  THAN 800 FT2/ CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE DESIGN AREA IN ACCORDANCE WITH THE PROVISIONS OF 9.5.2.1\n-   IN ROOMS OR COMPARTMENTS 800 FT2/  OR LESS CALCULATED BASED ON DELIVERING A MINIMUM OF 0.1 USGPM / FT2/ OVER THE ROOM  OR  THE COMPARTMENT USING THE AREA OF THE ROOM DIVIDED  BY THE NUMBER OF SPRINKLERS IN THE ROOM.";

                        }

                        // START STORE DATA OF RESIDENTIAL DESIGN AREAS
                        exist = false;
                        // The spinner value is how many design areas of this class are active. A
                        // group box numbered above it is skipped even if its fields still hold
                        // text.
                        if(numericUpDown1.Value > 0){
                            // existOnScreen is local to this block, so the residential criteria
                            // heading is written at most once per click. exist, a class member
                            // reset just above, also stops the later classes from writing the
                            // shared design heading again. If none of the three standard radios is
                            // checked, no residential branch matches and every residential area is
                            // skipped without a message.
                            bool existOnScreen = false;
                            // Areas are emitted in TabIndex order of their group boxes, not in the
                            // order of the Controls collection.
                            foreach (GroupBox groupBox in resindentialPanel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                // The residential wording depends on the standard radio. NFPA 13R
                                // and 13D cite fixed clauses, while NFPA 13 cites the
                                // edition-dependent sections set above.
                                if(standardRadioButton13r.Checked){

                                    // Every group box in the panel is visited, but only its Name
                                    // is used, to pick which set of text boxes to read. With the
                                    // spinner at 2, boxes no1 and no2 pass their count test and
                                    // no3 is skipped.
                                    if(groupBox.Name == "residentialno1" && numericUpDown1.Value >= 1 ){
                                        // An area whose fields are all empty is left out silently.
                                        // A filled description field alone is required; the second
                                        // text box is optional free text added at the end.
                                        if(residentialAreaIncludeno1TextBox.Text.ToUpper() != "" || residentialno1reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno1TextBox.Text.ToUpper() == "" && residentialno1reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno1TextBox.Text.ToUpper() == ""){
                                                // Returning from inside the foreach drops the partly
                                                // built MText. Text already added for earlier
                                                // sections and areas is thrown away with it, and
                                                // nothing reaches the drawing.
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.1] in [System Design] Tab or make all [Residential Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }
                                            
                                            // The first filled area of this class writes the class
                                            // heading, and also the shared design heading if no
                                            // earlier class wrote it.
                                            if(!existOnScreen){
                                                // exist is true once any earlier area has written
                                                // SPRINKLER SYSTEM DESIGN, so this inner test makes
                                                // that heading appear only before the first filled
                                                // area of the whole document.
                                                if(!exist){
                                                    // The section heading uses Header2 and a fontratio1
                                                    // blank-line group, like the scope and building
                                                    // headings before it.
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    // The two-line lead-in sentence goes out together
                                                    // with the section heading and is not repeated for
                                                    // each class.
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                // The class heading group has no blank-line group
                                                // after it. The AREAS INCLUDED group that follows
                                                // starts with two line breaks instead.
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            // Every area, the first included, begins with its own
                                            // AREAS INCLUDED subheading at Header3 size. Two
                                            // filled areas therefore give two such subheadings
                                            // under one class heading.
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            // The description text goes in without a trailing line
                                            // break. The CODE REFERENCES group that follows opens
                                            // with two line breaks of its own.
                                            ourMText.Contents += residentialAreaIncludeno1TextBox.Text.ToUpper() ;
                                            // Header4 is also the base height, so this \H keeps
                                            // the base size and the group only adds the underline.
                                            // The blank-line group after it uses fontratio2.
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            // The 13R list is fixed text with seven numbered items
                                            // and uses none of the NFPA 13 edition values set
                                            // before the loop. Only item 8 below depends on the
                                            // 13R edition combo box.
                                            ourMText.Contents += "1.   NFPA 13R - 7.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF 0.05 USGPM / FT² OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                "\n2.   NFPA 13R - 7.1.1.3.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n         UP TO A MAXIMUM OF FOUR SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                "\n3.   NFPA 13R - 7.2.2:\n-   THE NUMBER OF DESIGN SPRINKLERS FOR A CORRIDOR OR BREEZEWAY OUTSIDE THE DWELLING UNIT\n         SHALL INCLUDE UP TO THE FOUR MOST HYDRAULICALLY DEMANDING ADJACENT SPRINKLERS." +
                                                                "\n4.   NFPA 13R - 6.6.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                "\n5.   NFPA 13R - 6.6.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n         24 SQ. FT. AND HAVE WALLS AND CEILINGS SURFACED WITH NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL." +
                                                                "\n6.   NFPA 13R - 6.6.5:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ANY PORCHES, BALCONIES, CORRIDORS, CAR PORTS, PORTE COCHERES,\n         AND STAIRS THAT ARE OPEN AND ATTACHED." +
                                                                "\n7.   NFPA 13R - 6.6.6:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ATTICS, PENTHOUSE EQUIPMENT ROOMS, ELEVATOR MACHINE ROOMS,\n         CONCEALED SPACES DEDICATED EXCLUSIVELY TO AND CONTAINING ONLY DWELLING UNIT VENTILATION EQUIPMENT,\n         CRAWL SPACES, FLOOR-CEILING SPACES, ELEVATOR SHAFTS WHERE THE ELEVATOR INSTALLATION COMPLIES WITH\n         ANSI A17.1, SAFETY CODE FOR ELEVATOR AND ESCALATOR, AND OTHER CONCEALED SPACES THAT ARE NOT INTENDE\n         FOR LIVING PURPOSES OR STORAGE AND DO NOT CONTAIN FUEL-FIRED EQUIPMENT.\n";
                                            // Item 8 is added only for NFPA 13R editions 2019 and
                                            // 2022.
                                            if ((NFPA13RComboBox.Text.ToUpper() == "2019") || (NFPA13RComboBox.Text.ToUpper() == "2022"))
                                            {
                                                // Item 7 and item 8 both end with a line break, so
                                                // the free text line below starts after one blank
                                                // line whether or not item 8 is present.
                                                ourMText.Contents += "8.   NFPA 13R- 6.5.4.1:\n-   A SPRINKLER SHALL BE INSTALLED WITHIN THE CHUTE AT ALTERNATE FLOOR LEVELS IN BUILDINGS OVER TWO STORIES IN HEIGHT, WITH  A MANDATORY SPRINKLER LOCATED AT THE LOWEST SERVICE LEVEL.\n";
                                            }
                                            // The free text box is appended verbatim (upper-cased)
                                            // after the code references.
                                            ourMText.Contents += "\n" + residentialno1reachTextBox.Text.ToUpper() + "\n";

                                        }
                                        
                                    }else if(groupBox.Name == "residentialno2" && numericUpDown1.Value >= 2){
                                        // Area 2 is read only with the spinner at 2 or more. If
                                        // area 1 was empty, existOnScreen is still false here, so
                                        // area 2 is the one that writes the class heading.
                                        if(residentialAreaIncludeno2TextBox.Text.ToUpper() != "" || residentialno2reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno2TextBox.Text.ToUpper() == "" && residentialno2reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno2TextBox.Text.ToUpper() == ""){
                                                // The message names area No.2 so the user knows
                                                // which group box to complete or clear.
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.2] in [System Design] Tab or make all [Residential Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }
                                            
                                            // Same heading guard as area 1. Because existOnScreen
                                            // lives outside the foreach, its value carries over
                                            // from one group box to the next.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            // The area 2 output has the same structure as area 1:
                                            // subheading, description, code references, the
                                            // optional item 8, then free text.
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno2TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += "1.   NFPA 13R - 7.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF 0.05 USGPM / FT² OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                "\n2.   NFPA 13R - 7.1.1.3.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n         UP TO A MAXIMUM OF FOUR SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                "\n3.   NFPA 13R - 7.2.2:\n-   THE NUMBER OF DESIGN SPRINKLERS FOR A CORRIDOR OR BREEZEWAY OUTSIDE THE DWELLING UNIT\n         SHALL INCLUDE UP TO THE FOUR MOST HYDRAULICALLY DEMANDING ADJACENT SPRINKLERS." +
                                                                "\n4.   NFPA 13R - 6.6.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                "\n5.   NFPA 13R - 6.6.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n         24 SQ. FT. AND HAVE WALLS AND CEILINGS SURFACED WITH NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL." +
                                                                "\n6.   NFPA 13R - 6.6.5:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ANY PORCHES, BALCONIES, CORRIDORS, CAR PORTS, PORTE COCHERES,\n         AND STAIRS THAT ARE OPEN AND ATTACHED." +
                                                                "\n7.   NFPA 13R - 6.6.6:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ATTICS, PENTHOUSE EQUIPMENT ROOMS, ELEVATOR MACHINE ROOMS,\n         CONCEALED SPACES DEDICATED EXCLUSIVELY TO AND CONTAINING ONLY DWELLING UNIT VENTILATION EQUIPMENT,\n         CRAWL SPACES, FLOOR-CEILING SPACES, ELEVATOR SHAFTS WHERE THE ELEVATOR INSTALLATION COMPLIES WITH\n         ANSI A17.1, SAFETY CODE FOR ELEVATOR AND ESCALATOR, AND OTHER CONCEALED SPACES THAT ARE NOT INTENDE\n         FOR LIVING PURPOSES OR STORAGE AND DO NOT CONTAIN FUEL-FIRED EQUIPMENT.\n";
                                            if ((NFPA13RComboBox.Text.ToUpper() == "2019") || (NFPA13RComboBox.Text.ToUpper() == "2022"))
                                            {
                                                ourMText.Contents += "8.   NFPA 13R- 6.5.4.1:\n-   A SPRINKLER SHALL BE INSTALLED WITHIN THE CHUTE AT ALTERNATE FLOOR LEVELS IN BUILDINGS OVER TWO STORIES IN HEIGHT, WITH  A MANDATORY SPRINKLER LOCATED AT THE LOWEST SERVICE LEVEL.\n";
                                            }
                                            // With the free text box empty this still adds two
                                            // line breaks, so every written area ends with the
                                            // same spacing.
                                            ourMText.Contents += "\n" + residentialno2reachTextBox.Text.ToUpper() + "\n";
                                        }
                                        

                                    }else if(groupBox.Name == "residentialno3" && numericUpDown1.Value >= 3 ){
                                        
                                        // Area 3 follows the same rules as areas 1 and 2 and reads
                                        // the No.3 text boxes, but only with the spinner at 3. A
                                        // filled area 3 under a spinner value of 1 or 2 is
                                        // ignored.
                                        if(residentialAreaIncludeno3TextBox.Text.ToUpper() != "" || residentialno3reachTextBox.Text.ToUpper() != ""){
                                            
                                            if(residentialAreaIncludeno3TextBox.Text.ToUpper() == "" && residentialno3reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno3TextBox.Text.ToUpper() == ""){
                                                // As in the other areas, the description is the one
                                                // required field. Free text alone triggers this
                                                // warning instead of being printed.
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.3] in [System Design] Tab or make all [Residential Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }
                                        
                                            // Reaching here with existOnScreen false means both
                                            // earlier areas were empty or skipped by the spinner,
                                            // so area 3 writes the class heading.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno3TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += "1.   NFPA 13R - 7.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF 0.05 USGPM / FT² OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                "\n2.   NFPA 13R - 7.1.1.3.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n         UP TO A MAXIMUM OF FOUR SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                "\n3.   NFPA 13R - 7.2.2:\n-   THE NUMBER OF DESIGN SPRINKLERS FOR A CORRIDOR OR BREEZEWAY OUTSIDE THE DWELLING UNIT\n         SHALL INCLUDE UP TO THE FOUR MOST HYDRAULICALLY DEMANDING ADJACENT SPRINKLERS." +
                                                                "\n4.   NFPA 13R - 6.6.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                "\n5.   NFPA 13R - 6.6.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n         24 SQ. FT. AND HAVE WALLS AND CEILINGS SURFACED WITH NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL." +
                                                                "\n6.   NFPA 13R - 6.6.5:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ANY PORCHES, BALCONIES, CORRIDORS, CAR PORTS, PORTE COCHERES,\n         AND STAIRS THAT ARE OPEN AND ATTACHED." +
                                                                "\n7.   NFPA 13R - 6.6.6:\n-   SPRINKLER SHALL NOT BE REQUIRED IN ATTICS, PENTHOUSE EQUIPMENT ROOMS, ELEVATOR MACHINE ROOMS,\n         CONCEALED SPACES DEDICATED EXCLUSIVELY TO AND CONTAINING ONLY DWELLING UNIT VENTILATION EQUIPMENT,\n         CRAWL SPACES, FLOOR-CEILING SPACES, ELEVATOR SHAFTS WHERE THE ELEVATOR INSTALLATION COMPLIES WITH\n         ANSI A17.1, SAFETY CODE FOR ELEVATOR AND ESCALATOR, AND OTHER CONCEALED SPACES THAT ARE NOT INTENDE\n         FOR LIVING PURPOSES OR STORAGE AND DO NOT CONTAIN FUEL-FIRED EQUIPMENT.\n";
                                            // The 13R edition test compares ToUpper of the combo
                                            // text, which leaves digits unchanged, so only the
                                            // exact texts 2019 and 2022 add item 8.
                                            if ((NFPA13RComboBox.Text.ToUpper() == "2019") || (NFPA13RComboBox.Text.ToUpper() == "2022"))
                                            {
                                                ourMText.Contents += "8.   NFPA 13R- 6.5.4.1:\n-   A SPRINKLER SHALL BE INSTALLED WITHIN THE CHUTE AT ALTERNATE FLOOR LEVELS IN BUILDINGS OVER TWO STORIES IN HEIGHT, WITH  A MANDATORY SPRINKLER LOCATED AT THE LOWEST SERVICE LEVEL.\n";
                                            }
                                            ourMText.Contents += "\n" + residentialno3reachTextBox.Text.ToUpper() + "\n";
                                        }
                                    }
                                }else if(standardRadioButton13.Checked){
                                    // The NFPA 13 residential branch keeps the heading and area
                                    // steps of the 13R branch. Only the code references differ,
                                    // and they come from the edition values set before the loop.
                                    if(groupBox.Name == "residentialno1" && numericUpDown1.Value >= 1 ){
                                        if(residentialAreaIncludeno1TextBox.Text.ToUpper() != "" || residentialno1reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno1TextBox.Text.ToUpper() == "" && residentialno1reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno1TextBox.Text.ToUpper() == ""){
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.1] in [System Design] Tab or make all [Residential Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }

                                            // The shared design heading and the residential
                                            // heading behave here as in the 13R branch, whichever
                                            // standard is chosen.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno1TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            // Quotes the edition-dependent sections from
                                            // nfpaSectionb and nfpaSectionc, then the edition's
                                            // condition list from nfpaCondition.
                                            ourMText.Contents += "1.   NFPA 13 - " + nfpaSectionb + ":\nTHE  DESIGN AREA SHALL BE THE AREA THAT INCLUDE THE FOURTH ADJACENT SPRINKLER THAT PRODUCE THE GREATER HYDRAULIC DEMAND.\r\n" +
                                                                "\n2.   NFPA 13 - " + nfpaSectionc + ":\nTHE MINIMUM REQUIRED DISCHARGE FROM EACH OF THE FOUR HYDRAULICALLY MOST DEMANDING SPRINKLERS SHALL BE THE GREATER OF THE FOLLOWING:\n" + nfpaCondition;
                                            // nfpaCondition has no trailing line break, so the
                                            // leading line break here puts the free text, or an
                                            // empty line, on its own line after the last condition
                                            // bullet.
                                            ourMText.Contents += "\n" + residentialno1reachTextBox.Text.ToUpper() + "\n";
                                        }

                                    }else if(groupBox.Name == "residentialno2" && numericUpDown1.Value >= 2){
                                        // Area 2 under NFPA 13 repeats the area 1 steps with the
                                        // No.2 boxes and its own spinner threshold of 2.
                                        if(residentialAreaIncludeno2TextBox.Text.ToUpper() != "" || residentialno2reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno2TextBox.Text.ToUpper() == "" && residentialno2reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno2TextBox.Text.ToUpper() == ""){
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.2] in [System Design] Tab or make all [Residential Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }
                                            
                                            // When area 1 under NFPA 13 was skipped, this is the
                                            // first area to set existOnScreen and write the
                                            // residential heading.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            // Area 2 gets its own AREAS INCLUDED subheading, and
                                            // its references quote the same edition-dependent
                                            // sections as area 1.
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno2TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += "1.   NFPA 13 - " + nfpaSectionb + ":\nTHE  DESIGN AREA SHALL BE THE AREA THAT INCLUDE THE FOURTH ADJACENT SPRINKLER THAT PRODUCE THE GREATER HYDRAULIC DEMAND.\r\n" +
                                                                "\n2.   NFPA 13 - " + nfpaSectionc + ":\nTHE MINIMUM REQUIRED DISCHARGE FROM EACH OF THE FOUR HYDRAULICALLY MOST DEMANDING SPRINKLERS SHALL BE THE GREATER OF THE FOLLOWING:\n" + nfpaCondition;
                                            ourMText.Contents += "\n" + residentialno2reachTextBox.Text.ToUpper() + "\n";
                                        }

                                    }else if(groupBox.Name == "residentialno3" && numericUpDown1.Value >= 3 ){
                                        // Area 3 has its checks nested one level deeper, but the
                                        // outcome matches areas 1 and 2: all fields empty skips
                                        // the area, and free text without a description warns and
                                        // returns.
                                        if(residentialAreaIncludeno3TextBox.Text.ToUpper() != "" || residentialno3reachTextBox.Text.ToUpper() != ""){
                                            
                                            if(residentialAreaIncludeno3TextBox.Text.ToUpper() != "" || residentialno3reachTextBox.Text.ToUpper() != ""){
                                                if(residentialAreaIncludeno3TextBox.Text.ToUpper() == ""){
                                                    System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.3] in [System Design] Tab or make all [Residential Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                    return;
                                                }
                                        
                                                // The heading flags work as in the other areas, so
                                                // area 3 writes the headings only if nothing before
                                                // it in this class did.
                                                if(!existOnScreen){
                                                    if(!exist){
                                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                        ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                        exist = true;
                                                    }
                                                    ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                    existOnScreen = true;
                                                }
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                                ourMText.Contents += residentialAreaIncludeno3TextBox.Text.ToUpper();
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                                ourMText.Contents += "1.   NFPA 13 - " + nfpaSectionb + ":\nTHE  DESIGN AREA SHALL BE THE AREA THAT INCLUDE THE FOURTH ADJACENT SPRINKLER THAT PRODUCE THE GREATER HYDRAULIC DEMAND.\r\n" +
                                                                    "\n2.   NFPA 13 - " + nfpaSectionc + ":\nTHE MINIMUM REQUIRED DISCHARGE FROM EACH OF THE FOUR HYDRAULICALLY MOST DEMANDING SPRINKLERS SHALL BE THE GREATER OF THE FOLLOWING:\n" + nfpaCondition;
                                                // The area 3 free text ends the NFPA 13 residential
                                                // output. The next class begins with its own
                                                // heading, or the water supply section follows if no
                                                // class writes one.
                                                ourMText.Contents += "\n" + residentialno3reachTextBox.Text.ToUpper() + "\n";
                                            }
                                        } 
                                    }       
                                }else if(standardRadioButton13d.Checked){
                                    // The 13D branch prints a fixed four-item list. Unlike the 13R
                                    // branch it adds no edition-dependent item, so neither edition
                                    // combo box changes its wording.
                                    if(groupBox.Name == "residentialno1" && numericUpDown1.Value >= 1 ){
                                        if(residentialAreaIncludeno1TextBox.Text.ToUpper() != "" || residentialno1reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno1TextBox.Text.ToUpper() == "" && residentialno1reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno1TextBox.Text.ToUpper() == ""){
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.1] in [System Design] Tab or make all [Residential Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }

                                            // Same flag logic as the other residential branches,
                                            // because exactly one standard branch runs for each
                                            // group box.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno1TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";

                                            // The 13D branch quotes fixed clause numbers that do
                                            // not change with the selected edition.
                                            ourMText.Contents += "1.   NFPA 13R - 10.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF  0.05 USGPM / FT2/ OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                "\n2.   NFPA 13R - 10.2.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n   UP TO A MAXIMUM OF TWO SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                "\n3.   NFPA 13R - 8.3.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                "\n4.   NFPA 13R - 8.3.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n   24 SQ. FT. AND  THE SHORTEST DIMENSION DOES NOT EXCEED 3 FT HAVE WALLS AND CEILINGS SURFACED WITH      NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL.\n";
                                            // The four-item list ends with a line break, so the
                                            // free text follows after one blank line, as in the
                                            // 13R branch.
                                            ourMText.Contents += "\n" + residentialno1reachTextBox.Text.ToUpper() + "\n";
                                        }


                                    }else if(groupBox.Name == "residentialno2" && numericUpDown1.Value >= 2){
                                        // Area 2 under 13D reads the No.2 boxes. The same heading
                                        // flags decide whether it writes the class and section
                                        // headings.
                                        if(residentialAreaIncludeno2TextBox.Text.ToUpper() != "" || residentialno2reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno2TextBox.Text.ToUpper() == "" && residentialno2reachTextBox.Text.ToUpper() == ""){
                                                continue;
                                            }else if(residentialAreaIncludeno2TextBox.Text.ToUpper() == ""){
                                                System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.2] in [System Design] Tab or make all [Residential Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                return;
                                            }
                                            
                                            // The 13D area 2 heading guard is the same as in areas
                                            // 1 and 3.
                                            if(!existOnScreen){
                                                if(!exist){
                                                    ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                    ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                    exist = true;
                                                }
                                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                existOnScreen = true;
                                            }
                                            // Each 13D area repeats the same fixed four-item list,
                                            // so two filled areas print it twice.
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                            ourMText.Contents += residentialAreaIncludeno2TextBox.Text.ToUpper();
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";

                                            ourMText.Contents += "1.   NFPA 13R - 10.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF  0.05 USGPM / FT2/ OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                "\n2.   NFPA 13R - 10.2.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n   UP TO A MAXIMUM OF TWO SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                "\n3.   NFPA 13R - 8.3.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                "\n4.   NFPA 13R - 8.3.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n   24 SQ. FT. AND  THE SHORTEST DIMENSION DOES NOT EXCEED 3 FT HAVE WALLS AND CEILINGS SURFACED WITH      NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL.\n";
                                            
                                            ourMText.Contents += "\n" + residentialno2reachTextBox.Text.ToUpper() + "\n";
                                        }

                                    }else if(groupBox.Name == "residentialno3" && numericUpDown1.Value >= 3 ){
                                        // Area 3 under 13D has the same nested check layout as the
                                        // NFPA 13 area 3 branch, with the same skip, warn and
                                        // write outcomes.
                                        if(residentialAreaIncludeno3TextBox.Text.ToUpper() != "" || residentialno3reachTextBox.Text.ToUpper() != ""){

                                            if(residentialAreaIncludeno3TextBox.Text.ToUpper() != "" || residentialno3reachTextBox.Text.ToUpper() != ""){
                                                if(residentialAreaIncludeno3TextBox.Text.ToUpper() == ""){
                                                    System.Windows.Forms.MessageBox.Show("Please fill [Residential AREAS INCLUDED No.3] in [System Design] Tab or make all [Residential Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                                    return;
                                                }
                                                // If areas 1 and 2 were both empty, this area writes
                                                // the headings.
                                                if(!existOnScreen){
                                                    if(!exist){
                                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                        ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                        exist = true;
                                                    }
                                                    ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - RESIDENTIAL :}";
                                                    existOnScreen = true;
                                                }
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                                ourMText.Contents += residentialAreaIncludeno3TextBox.Text.ToUpper();
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";

                                                ourMText.Contents += "1.   NFPA 13R - 10.1.1.1:\n-   THE  SYSTEM SHALL PROVIDE THE GREATER OF  0.05 USGPM / FT2/ OR SPRINKLER LISTING OF THE DESIGN SPRINKLERS." +
                                                                    "\n2.   NFPA 13R - 10.2.1:\n-   THE NUMBER OF DESIGN SPRINKLERS SHALL BE ALL THE SPRINKLERS WITHIN A COMPARTMENT,\n   UP TO A MAXIMUM OF TWO SPRINKLERS, THAT REQUIRE THE GREATEST HYDRAULIC DEMAND" +
                                                                    "\n3.   NFPA 13R - 8.3.2:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN BATHROOMS WHERE THE BATHROOM AREA DOES NOT EXCEED 55 SQ. FT." +
                                                                    "\n4.   NFPA 13R - 8.3.3:\n-   SPRINKLERS SHALL NOT BE REQUIRED IN CLOTHES CLOSETS, LINEN CLOSETS, AND PANTRIES THAT DO NOT EXCEED\n   24 SQ. FT. AND  THE SHORTEST DIMENSION DOES NOT EXCEED 3 FT HAVE WALLS AND CEILINGS SURFACED WITH      NONCOMBUSTIBLE OR LIMITED COMBUSTIBLE MATERIAL.\n";
                                                
                                                ourMText.Contents += "\n" + residentialno3reachTextBox.Text.ToUpper() + "\n";
                                            }
                                        } 
                                    }       
                                }
                            }
                            
                            
                        }
                        // __________________________________________________________________________________________
                        // START STORE DATA OF LIGHT HAZARD DESIGN AREAS
                        if(numericUpDown2.Value > 0){
                            // Per-class flag: the "LIGHT HAZARD" criteria heading is written once,
                            // before the first filled area.
                            bool existOnScreen = false;
                            // The light hazard loop runs only for spinner values above 0. Its own
                            // existOnScreen starts false, while exist keeps whatever the
                            // residential loop left, so the shared section heading is not written
                            // twice.
                            foreach (GroupBox groupBox in lightHazardPanel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                // Each hazard class uses the same three-area pattern. Only the
                                // panel, the box names, the density figure, the hose allowance and
                                // the storage text change from class to class.
                                if(groupBox.Name == "lightHazardno1" && numericUpDown2.Value >= 1 ){
                                    // An area counts as used if any of its four fields has text.
                                    // The description, percent and resulting-area fields are then
                                    // all required, while the free text stays optional.
                                    if(lightHazardAreaIncludeno1TextBox.Text.ToUpper() != "" || lightHazardno1percentTextBox.Text.ToUpper() != "" || lightHazardno1resultTextBox.Text.ToUpper() != "" || lightHazardno1reachTextBox.Text.ToUpper() != "")
                                    {
                                        // Three fields are required: description, percent and
                                        // resulting area. The applied-for combo box is not
                                        // checked, so an empty selection prints WAS APPLIED FOR
                                        // with nothing after it.
                                        if(lightHazardAreaIncludeno1TextBox.Text.ToUpper() == "" || lightHazardno1percentTextBox.Text.ToUpper() == "" || lightHazardno1resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Light Hazard Design Area No.1] Necessary filds in [System Design] Tab or make all [Light Hazard Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                    
                                        // If no residential area was written, this is where
                                        // SPRINKLER SYSTEM DESIGN and its lead-in first appear.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            // This group ends right after the colon, so AREAS
                                            // INCLUDED follows after one blank line.
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - LIGHT HAZARD:}";
                                            existOnScreen = true;
                                        }
                                        // As in the residential areas, the description sits
                                        // between an AREAS INCLUDED subheading and a CODE
                                        // REFERENCES subheading.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += lightHazardAreaIncludeno1TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // Density and area per class in these notes: light 0.10,
                                        // OH I 0.15, OH II 0.20 over 1,500 sq ft; EH I 0.30, EH II
                                        // 0.40 over 2,500 sq ft.
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.10 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        // The radio picks the REDUCTION or INCREASEMENT wording.
                                        // The percent and result are printed as typed, with no
                                        // check that they agree.
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (lightHazardno11Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + lightHazardno1percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + lightHazardno1appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + lightHazardno1resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        // Trace of item 2 just above: with the reduction radio on,
                                        // percent 25 and result 1125, it reads A DESIGN AREA
                                        // REDUCTION OF 25%  WAS APPLIED FOR, then the combo text,
                                        // a line break, and THE RESULTING DESIGN AREA IS
                                        // 1125SQ.FT. Item 3 here then quotes the table number from
                                        // nfpaTable.
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ":  LIGHT HAZARD -> 100 USGPM HOSE ALLOWANCE\n";
                                        // STORAGE CRITERIA opens with a single line break, because
                                        // item 3 already ends with one. CODE REFERENCES follows
                                        // description text that has no break, so it opens with
                                        // two.
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // Light hazard storage is one fixed sentence. The ordinary
                                        // hazard classes print a commodity list in this place
                                        // instead.
                                        ourMText.Contents += "AS PER NFPA 13, PRODUCT STORAGE IS NOT PERMITTED FOR LIGHT HAZARD OCCUPANCIES.\n";
                                        // The free text always comes last in an area, after the
                                        // storage criteria, and is upper-cased like every other
                                        // typed value.
                                        ourMText.Contents += "\n" + lightHazardno1reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "lightHazardno2" && numericUpDown2.Value >= 2){
                                    // Area 2 uses the No.2 boxes and its own radio,
                                    // lightHazardno21Radio, to choose between REDUCTION and
                                    // INCREASEMENT.
                                    if(lightHazardAreaIncludeno2TextBox.Text.ToUpper() != "" || lightHazardno2percentTextBox.Text.ToUpper() != "" || lightHazardno2resultTextBox.Text.ToUpper() != "" || lightHazardno2reachTextBox.Text.ToUpper() != "")
                                    {
                                        if(lightHazardAreaIncludeno2TextBox.Text.ToUpper() == "" || lightHazardno2percentTextBox.Text.ToUpper() == "" || lightHazardno2resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Light Hazard Design Area No.2] Necessary filds in [System Design] Tab or make all [Light Hazard Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        
                                        // Reaching this point with existOnScreen false means light
                                        // hazard area 1 printed nothing, so area 2 writes the
                                        // class heading.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - LIGHT HAZARD:}";
                                            existOnScreen = true;
                                        }
                                        // Area 2 writes its own subheadings, so two filled areas
                                        // appear one after the other under one class heading.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += lightHazardAreaIncludeno2TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.10 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (lightHazardno21Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + lightHazardno2percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + lightHazardno2appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + lightHazardno2resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ":  LIGHT HAZARD -> 100 USGPM HOSE ALLOWANCE\n";
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "AS PER NFPA 13, PRODUCT STORAGE IS NOT PERMITTED FOR LIGHT HAZARD OCCUPANCIES.\n";
                                        ourMText.Contents += "\n" + lightHazardno2reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "lightHazardno3" && numericUpDown2.Value >= 3){
                                    // Area 3 needs the spinner at 3. The same four-field presence
                                    // test decides whether it is used at all.
                                    if(lightHazardAreaIncludeno3TextBox.Text.ToUpper() != "" || lightHazardno3percentTextBox.Text.ToUpper() != "" || lightHazardno3resultTextBox.Text.ToUpper() != "" || lightHazardno3reachTextBox.Text.ToUpper() != "")
                                    {
                                        if(lightHazardAreaIncludeno3TextBox.Text.ToUpper() == "" || lightHazardno3percentTextBox.Text.ToUpper() == "" || lightHazardno3resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Light Hazard Design Area No.3] Necessary filds in [System Design] Tab or make all [Light Hazard Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                    
                                        // Same heading guard as the other light hazard areas.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - LIGHT HAZARD:}";
                                            existOnScreen = true;
                                        }
                                        // The output matches areas 1 and 2, with
                                        // lightHazardno31Radio and the No.3 boxes.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += lightHazardAreaIncludeno3TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.10 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (lightHazardno31Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + lightHazardno3percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + lightHazardno3appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + lightHazardno3resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ":  LIGHT HAZARD -> 100 USGPM HOSE ALLOWANCE\n";
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "AS PER NFPA 13, PRODUCT STORAGE IS NOT PERMITTED FOR LIGHT HAZARD OCCUPANCIES.\n";
                                        ourMText.Contents += "\n" + lightHazardno3reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }
                            }
                        }
                        // __________________________________________________________________________________________         
                        // START STORE DATA OF ORDINARY HAZARD I DESIGN AREAS
                        if(numericUpDown3.Value > 0){
                            bool existOnScreen = false;
                            foreach (GroupBox groupBox in ordinaryHazard1Panel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                if(groupBox.Name == "ordinaryHazard1no1" && numericUpDown3.Value >= 1 ){
                                    if(ordinaryHazard1AreaIncludeno1TextBox.Text.ToUpper() != "" || ordinaryHazard1no1percentTextBox.Text.ToUpper() != "" || ordinaryHazard1no1resultTextBox.Text.ToUpper() != "" || ordinaryHazard1no1reachTextBox.Text.ToUpper() != ""){

                                        if(ordinaryHazard1AreaIncludeno1TextBox.Text.ToUpper() == "" || ordinaryHazard1no1percentTextBox.Text.ToUpper() == "" || ordinaryHazard1no1resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group I Design Area No.1] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group I Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        // The area text starts with the usual AREAS INCLUDED
                                        // subheading at Header3 size.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard1AreaIncludeno1TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // The density of 0.15 over 1,500 sq ft is fixed text for
                                        // this class. Only the figure number changes with the
                                        // edition.
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.15 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - ";
                                        // Produces the same numbers as nfpaSection for each
                                        // edition branch, written out here.
                                        if(NFPA13ComboBox.Text == "2013" || NFPA13ComboBox.Text == "2016"){
                                            // For 2013 and 2016, nfpaSection holds 11.2.3.2.3, so
                                            // this branch prints that number.
                                            ourMText.Contents += nfpaSection;
                                        }else if(NFPA13ComboBox.Text == "2019"){
                                            // Combo text 2019 prints 19.3.3.2.3 here, the same
                                            // value nfpaSection was given for 2019.
                                            ourMText.Contents += "19.3.3.2.3";
                                        }else{
                                            // Any other edition text prints 19.2.3.2.3, matching
                                            // the final else branch before the loops.
                                            ourMText.Contents += "19.2.3.2.3";

                                        }
                                        // The rest of item 2 follows the light hazard wording,
                                        // with ordinaryHazard1no11Radio choosing REDUCTION when
                                        // checked and INCREASEMENT otherwise.
                                        ourMText.Contents += " :  A DESIGN AREA " + (ordinaryHazard1no11Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard1no1percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard1no1appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard1no1resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        // The hose allowance line differs from the light hazard
                                        // line only in the class name and the 250 USGPM figure.
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD I -> 250 USGPM HOSE ALLOWANCE\n";                                                             
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // In a verbatim string each pair of quote marks prints a
                                        // single quote mark, so the heights print with an inch
                                        // sign. The line breaks written in the source become line
                                        // breaks in the text.
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD I OCCUPANCIES:
   - CLASS I COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS II COMMODITIES:   10'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS III-IV COMMODITIES:   NOT PERMITTED
   - PLASTICS COMMODITIES:   NOT PERMITTED
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard1no1reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "ordinaryHazard1no2" && numericUpDown3.Value >= 2){
                                    if(ordinaryHazard1AreaIncludeno2TextBox.Text.ToUpper() != "" || ordinaryHazard1no2percentTextBox.Text.ToUpper() != "" || ordinaryHazard1no2resultTextBox.Text.ToUpper() != "" || ordinaryHazard1no2reachTextBox.Text.ToUpper() != ""){

                                        if(ordinaryHazard1AreaIncludeno2TextBox.Text.ToUpper() == "" || ordinaryHazard1no2percentTextBox.Text.ToUpper() == "" || ordinaryHazard1no2resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group I Design Area No.2] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group I Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard1AreaIncludeno2TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.15 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (ordinaryHazard1no21Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard1no2percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard1no2appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard1no2resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD I -> 250 USGPM HOSE ALLOWANCE\n";         
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD I OCCUPANCIES:
   - CLASS I COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS II COMMODITIES:   10'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS III-IV COMMODITIES:   NOT PERMITTED
   - PLASTICS COMMODITIES:   NOT PERMITTED
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard1no2reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "ordinaryHazard1no3" && numericUpDown3.Value >= 3){
                                    if(ordinaryHazard1AreaIncludeno3TextBox.Text.ToUpper() != "" || ordinaryHazard1no3percentTextBox.Text.ToUpper() != "" || ordinaryHazard1no3resultTextBox.Text.ToUpper() != "" || ordinaryHazard1no3reachTextBox.Text.ToUpper() != ""){

                                        if(ordinaryHazard1AreaIncludeno3TextBox.Text.ToUpper() == "" || ordinaryHazard1no3percentTextBox.Text.ToUpper() == "" || ordinaryHazard1no3resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group I Design Area No.3] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group I Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        // Same heading guard as areas 1 and 2 of this class.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard1AreaIncludeno3TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.15 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (ordinaryHazard1no31Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard1no3percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard1no3appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard1no3resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD I -> 250 USGPM HOSE ALLOWANCE\n";        
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD I OCCUPANCIES:
   - CLASS I COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS II COMMODITIES:   10'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS III-IV COMMODITIES:   NOT PERMITTED
   - PLASTICS COMMODITIES:   NOT PERMITTED
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard1no3reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }
                            }
                        }
                        // __________________________________________________________________________________________           
                        // START STORE DATA OF ORDINARY HAZARD II DESIGN AREAS
                        if(numericUpDown4.Value > 0){
                            bool existOnScreen = false;
                            foreach (GroupBox groupBox in ordinaryHazard2Panel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                if(groupBox.Name == "ordinaryHazard2no1" && numericUpDown4.Value >= 1 ){
                                    if(ordinaryHazard2AreaIncludeno1TextBox.Text.ToUpper() != "" || ordinaryHazard2no1percentTextBox.Text.ToUpper() != "" || ordinaryHazard2no1resultTextBox.Text.ToUpper() != "" || ordinaryHazard2no1reachTextBox.Text.ToUpper() != ""){

                                        // The required fields are the same three as in every
                                        // hazard class.
                                        if(ordinaryHazard2AreaIncludeno1TextBox.Text.ToUpper() == "" || ordinaryHazard2no1percentTextBox.Text.ToUpper() == "" || ordinaryHazard2no1resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group II Design Area No.1] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group II Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // Only the first written Group II area adds the class
                                        // heading, and with it the section heading if no earlier
                                        // class wrote one.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            // This heading ends with "\r\n" inside its group,
                                            // unlike the other class headings, so there is an
                                            // extra line break before AREAS INCLUDED.
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD II:\r\n}";
                                            existOnScreen = true;
                                        }
                                        // AREAS INCLUDED opens with two line breaks of its own, on
                                        // top of the break written inside the Group II heading.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard2AreaIncludeno1TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // Group II quotes 0.20 USGPM over the same 1,500 sq ft
                                        // area as Group I.
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.20 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (ordinaryHazard2no11Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard2no1percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard2no1appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard2no1resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        // The Group II hose line repeats Group I's 250 USGPM
                                        // figure with the class name changed.
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD II -> 250 USGPM HOSE ALLOWANCE\n";       
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD II OCCUPANCIES:
   - CLASS I-III COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS IV COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE)
   - CLASS IV COMMODITIES:   10'-0"" HIGH MAXIMUM (RACK)
   - PLASTICS COMMODITIES:   5'-0"" HIGH MAXIMUM (SOLID PILE)
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard2no1reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "ordinaryHazard2no2" && numericUpDown4.Value >= 2){
                                    // Area 2 of Group II uses ordinaryHazard2no21Radio for the
                                    // reduction or increase wording.
                                    if(ordinaryHazard2AreaIncludeno2TextBox.Text.ToUpper() != "" || ordinaryHazard2no2percentTextBox.Text.ToUpper() != "" || ordinaryHazard2no2resultTextBox.Text.ToUpper() != "" || ordinaryHazard2no2reachTextBox.Text.ToUpper() != ""){

                                        if(ordinaryHazard2AreaIncludeno2TextBox.Text.ToUpper() == "" || ordinaryHazard2no2percentTextBox.Text.ToUpper() == "" || ordinaryHazard2no2resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group II Design Area No.2] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group II Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // The Group II heading with its extra line break is
                                        // written by whichever area comes first.
                                        if(!existOnScreen){
                                            if(!exist){
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                            ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                            exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD II:\r\n}";
                                            existOnScreen = true;
                                        }
                                        // Area 2 output follows area 1 of Group II with the No.2
                                        // controls.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard2AreaIncludeno2TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.20 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (ordinaryHazard2no21Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard2no2percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard2no2appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard2no2resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD II -> 250 USGPM HOSE ALLOWANCE\n";
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD II OCCUPANCIES:
   - CLASS I-III COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS IV COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE)
   - CLASS IV COMMODITIES:   10'-0"" HIGH MAXIMUM (RACK)
   - PLASTICS COMMODITIES:   5'-0"" HIGH MAXIMUM (SOLID PILE)
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard2no2reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "ordinaryHazard2no3" && numericUpDown4.Value >= 3){
                                    // Area 3 of Group II needs numericUpDown4 at 3 or more.
                                    if(ordinaryHazard2AreaIncludeno3TextBox.Text.ToUpper() != "" || ordinaryHazard2no3percentTextBox.Text.ToUpper() != "" || ordinaryHazard2no3resultTextBox.Text.ToUpper() != "" || ordinaryHazard2no3reachTextBox.Text.ToUpper() != ""){

                                        if(ordinaryHazard2AreaIncludeno3TextBox.Text.ToUpper() == "" || ordinaryHazard2no3percentTextBox.Text.ToUpper() == "" || ordinaryHazard2no3resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Ordinary Hazard - Group II Design Area No.3] Necessary filds in [System Design] Tab or make all [Ordinary Hazard - Group II Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // Same heading guard as the other Group II areas.
                                        if(!existOnScreen){
                                            if(!exist){
                                            ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                            ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                            exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - ORDINARY HAZARD II:\r\n}";
                                            existOnScreen = true;
                                        }
                                        // Area 3 output uses ordinaryHazard2no31Radio and the No.3
                                        // controls.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += ordinaryHazard2AreaIncludeno3TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.20 USGPM / FT² OVER 1,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (ordinaryHazard2no31Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + ordinaryHazard2no3percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + ordinaryHazard2no3appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + ordinaryHazard2no3resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": ORDINARY HAZARD II -> 250 USGPM HOSE ALLOWANCE\n";
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS
FOR ORDINARY HAZARD II OCCUPANCIES:
   - CLASS I-III COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE OR RACK)
   - CLASS IV COMMODITIES:   12'-0"" HIGH MAXIMUM (SOLID PILE)
   - CLASS IV COMMODITIES:   10'-0"" HIGH MAXIMUM (RACK)
   - PLASTICS COMMODITIES:   5'-0"" HIGH MAXIMUM (SOLID PILE)
   **NO IDLE WOOD OR PLASTIC PALLET STORAGE ALLOWED**
";
                                        ourMText.Contents += "\n" + ordinaryHazard2no3reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }
                            }
                        }
                        // __________________________________________________________________________________________           
                        // START STORE DATA OF EXTRA HAZARD I DESIGN AREAS
                        if(numericUpDown5.Value > 0){
                            bool existOnScreen = false;
                            foreach (GroupBox groupBox in extraHazard1Panel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                if(groupBox.Name == "extraHazard1no1" && numericUpDown5.Value >= 1 ){
                                    if(extraHazard1AreaIncludeno1TextBox.Text.ToUpper() != "" || extraHazard1no1percentTextBox.Text.ToUpper() != "" || extraHazard1no1resultTextBox.Text.ToUpper() != "" || extraHazard1no1reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard1AreaIncludeno1TextBox.Text.ToUpper() == "" || extraHazard1no1percentTextBox.Text.ToUpper() == "" || extraHazard1no1resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group I Design Area No.1] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group I Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }

                                            // This heading has no trailing line break, like every
                                            // class heading except Ordinary Hazard II.
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        // Each extra hazard area opens with AREAS INCLUDED at
                                        // Header3 size.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard1AreaIncludeno1TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // The extra hazard density figures use a 2,500 sq ft area,
                                        // larger than the 1,500 sq ft of the lighter classes.
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.30 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard1no11Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard1no1percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard1no1appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard1no1resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        // Both extra hazard classes cite a 500 USGPM hose
                                        // allowance.
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD I -> 500 USGPM HOSE ALLOWANCE\n";     
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // The storage text for extra hazard is a fixed instruction
                                        // line, printed as is.
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard1no1reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "extraHazard1no2" && numericUpDown5.Value >= 2){
                                    if(extraHazard1AreaIncludeno2TextBox.Text.ToUpper() != "" || extraHazard1no2percentTextBox.Text.ToUpper() != "" || extraHazard1no2resultTextBox.Text.ToUpper() != "" || extraHazard1no2reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard1AreaIncludeno2TextBox.Text.ToUpper() == "" || extraHazard1no2percentTextBox.Text.ToUpper() == "" || extraHazard1no2resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group I Design Area No.2] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group I Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        // Area 2 output matches area 1 apart from the controls it
                                        // reads.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard1AreaIncludeno2TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.30 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard1no21Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard1no2percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard1no2appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard1no2resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD I -> 500 USGPM HOSE ALLOWANCE\n"; 
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard1no2reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "extraHazard1no3" && numericUpDown5.Value >= 3){
                                    if(extraHazard1AreaIncludeno3TextBox.Text.ToUpper() != "" || extraHazard1no3percentTextBox.Text.ToUpper() != "" || extraHazard1no3resultTextBox.Text.ToUpper() != "" || extraHazard1no3reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard1AreaIncludeno3TextBox.Text.ToUpper() == "" || extraHazard1no3percentTextBox.Text.ToUpper() == "" || extraHazard1no3resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group I Design Area No.3] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group I Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // Same heading guard as areas 1 and 2.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD I:}";
                                            existOnScreen = true;
                                        }
                                        // Area 3 output uses extraHazard1no31Radio and the No.3
                                        // boxes.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard1AreaIncludeno3TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.30 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard1no31Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard1no3percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard1no3appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard1no3resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD I -> 500 USGPM HOSE ALLOWANCE\n"; 
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard1no3reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }
                            }
                        }
                        // __________________________________________________________________________________________           
                        // START STORE DATA OF EXTRA HAZARD II DESIGN AREAS
                        if(numericUpDown6.Value > 0){
                            bool existOnScreen = false;
                            // Extra Hazard II reads extraHazard2Panel and is gated on
                            // numericUpDown6. It is the last design class, so the exist flag is
                            // reset for water supply right after it.
                            foreach (GroupBox groupBox in extraHazard2Panel.Controls.OfType<GroupBox>().OrderBy(c => c.TabIndex))
                            {
                                if(groupBox.Name == "extraHazard2no1" && numericUpDown6.Value >= 1 ){
                                    if(extraHazard2AreaIncludeno1TextBox.Text.ToUpper() != "" || extraHazard2no1percentTextBox.Text.ToUpper() != "" || extraHazard2no1resultTextBox.Text.ToUpper() != "" || extraHazard2no1reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard2AreaIncludeno1TextBox.Text.ToUpper() == "" || extraHazard2no1percentTextBox.Text.ToUpper() == "" || extraHazard2no1resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group II Design Area No.1] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group II Design Area No.1] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // If no earlier class printed an area, Extra Hazard II
                                        // writes the section heading and lead-in.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD II:}";
                                            existOnScreen = true;
                                        }
                                        // The AREAS INCLUDED subheading and description layout are
                                        // the same as in every other class.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard2AreaIncludeno1TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.40 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard2no11Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard2no1percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard2no1appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard2no1resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD II -> 500 USGPM HOSE ALLOWANCE\n";    
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        // The storage text is the same fixed instruction as for
                                        // Extra Hazard I.
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard2no1reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "extraHazard2no2" && numericUpDown6.Value >= 2){
                                    // Area 2 of Extra Hazard II uses extraHazard2no21Radio and the
                                    // No.2 boxes.
                                    if(extraHazard2AreaIncludeno2TextBox.Text.ToUpper() != "" || extraHazard2no2percentTextBox.Text.ToUpper() != "" || extraHazard2no2resultTextBox.Text.ToUpper() != "" || extraHazard2no2reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard2AreaIncludeno2TextBox.Text.ToUpper() == "" || extraHazard2no2percentTextBox.Text.ToUpper() == "" || extraHazard2no2resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group II Design Area No.2] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group II Design Area No.2] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }
                                        
                                        // Same heading guard as area 1 of this class.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD II:}";
                                            existOnScreen = true;
                                        }
                                        // Area 2 output follows area 1 with the No.2 controls.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard2AreaIncludeno2TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.40 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard2no21Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard2no2percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard2no2appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard2no2resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD II -> 500 USGPM HOSE ALLOWANCE\n"; 
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard2no2reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }else if(groupBox.Name == "extraHazard2no3" && numericUpDown6.Value >= 3){
                                    // Area 3 of Extra Hazard II needs numericUpDown6 at 3 or more.
                                    if(extraHazard2AreaIncludeno3TextBox.Text.ToUpper() != "" || extraHazard2no3percentTextBox.Text.ToUpper() != "" || extraHazard2no3resultTextBox.Text.ToUpper() != "" || extraHazard2no3reachTextBox.Text.ToUpper() != ""){

                                        if(extraHazard2AreaIncludeno3TextBox.Text.ToUpper() == "" || extraHazard2no3percentTextBox.Text.ToUpper() == "" || extraHazard2no3resultTextBox.Text.ToUpper() == ""){
                                            System.Windows.Forms.MessageBox.Show("Please fill all [Extra Hazard - Group II Design Area No.3] Necessary filds in [System Design] Tab or make all [Extra Hazard - Group II Design Area No.3] filds empty", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                                            return;
                                        }

                                        // Area 3 writes the Extra Hazard II heading only if areas
                                        // 1 and 2 printed nothing.
                                        if(!existOnScreen){
                                            if(!exist){
                                                ourMText.Contents += "{\n\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER SYSTEM DESIGN:}{\\H" + fontratio1.ToString() + "\n\n}";
                                                ourMText.Contents += "THIS SPRINKLER SYSTEM HAS BEEN DESIGNED IN ACCORDANCE WITH THE\nFOLLOWING CODES & STANDARDS:\n";
                                                exist = true;
                                            }
                                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "SPRINKLER DESIGN CRITERIA - EXTRA HAZARD II:}";
                                            existOnScreen = true;
                                        }
                                        // Area 3 output uses extraHazard2no31Radio and the No.3
                                        // boxes.
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht3.ToString() + "AREAS INCLUDED:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += extraHazard2AreaIncludeno3TextBox.Text.ToUpper();
                                        ourMText.Contents += "{\n\n\\L\\H" + fontHegidht4.ToString() + "CODE REFERENCES:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += "1.   NFPA 13 - FIGURE " + nfpaFigure + ":  CHOOSE 0.40 USGPM / FT² OVER 2,500 SQ. FT\n";
                                        ourMText.Contents += "2.   NFPA 13 - " + nfpaSection + " :  A DESIGN AREA " + (extraHazard2no31Radio.Checked ? "REDUCTION" : "INCREASEMENT") + " OF " + extraHazard2no3percentTextBox.Text.ToUpper() + "%  WAS APPLIED FOR " + extraHazard2no3appiedComboBox.Text.ToUpper() + "\n      THE RESULTING DESIGN AREA IS " + extraHazard2no3resultTextBox.Text.ToUpper() + "SQ.FT\n";
                                        ourMText.Contents += "3.   NFPA 13 - TABLE " + nfpaTable + ": EXTRA HAZARD II -> 500 USGPM HOSE ALLOWANCE\n"; 
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht4.ToString() + "STORAGE CRITERIA:}{\\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"AS PER NFPA 13, PRODUCT STORAGE IS NOT TO EXCEED THE FOLLOWING HEIGHTS:
   - **LIST STORAGE ALLOWANCES PER TABLE 13.2.1 (PAGE 655)**
";
                                        ourMText.Contents += "\n" + extraHazard2no3reachTextBox.Text.ToUpper() + "\n";
                                    }
                                }
                            }
                        }
                        // exist is reused so that the water-supply heading is written once, by
                        // whichever of the following items appears first.
                        exist = false;
                        // WATER SUPPLY INFORMATION 
                        if(staticTextBox.Text.ToUpper() != "" ){
                            // The water-supply heading opens with one line break and a fontratio1
                            // blank-line group. It comes before whichever of static, residual,
                            // date or location is printed first.
                            if(!exist){
                                // This heading uses Header2 like the other main sections. Because
                                // exist is set right after, none of the later items repeats it.
                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "WATER SUPPLY INFORMATION:}{\\H" + fontratio1.ToString() + "\n\n}";
                                exist = true;
                            }
                            // Static pressure is printed when its box has text, followed by a
                            // blank line.
                            ourMText.Contents += @"STATIC:           " + staticTextBox.Text.ToUpper() + " PSI"+ @"
";
                            // This second verbatim literal adds only a line break, which leaves a
                            // blank line after the static line.
                            ourMText.Contents += @"
";
                        }
                        // A residual line needs both flow and pressure. With only one of them
                        // filled, that line is dropped.
                        if(residual11TextBox.Text.ToUpper() != "" && residual12TextBox.Text.ToUpper() != ""){
                            if(!exist){
                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "WATER SUPPLY INFORMATION:}{\\H" + fontratio1.ToString() + "\n\n}";
                                exist = true;
                            }
                            // Trace: flow 1000 and pressure 50 give RESIDUAL:      1000 USGPM   @
                            // 50 PSI, then a blank line. The two residual pairs are tested
                            // separately, so the second can print without the first.
                            ourMText.Contents += "RESIDUAL:      " + residual11TextBox.Text.ToUpper() + " USGPM   @ " + residual12TextBox.Text.ToUpper() + " PSI\n\n";
                        }
                        // The second residual pair uses residual21 for flow and residual22 for
                        // pressure, the same layout as the first pair.
                        if(residual21TextBox.Text.ToUpper() != "" && residual22TextBox.Text.ToUpper() != ""){
                            if(!exist){
                                ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "WATER SUPPLY INFORMATION:}{\\H" + fontratio1.ToString() + "\n\n}";
                                exist = true;
                            }
                            ourMText.Contents += "RESIDUAL:      " + residual21TextBox.Text.ToUpper() + " USGPM   @ " + residual22TextBox.Text.ToUpper() + " PSI\n\n";
                        }
                        // The outer test passes if any part has text, and the inner test then
                        // drops only the exact placeholder set. The comparison uses ToUpper, so
                        // day, month and year typed in lower case also count as placeholders.
                        // Trace: day 12, month MONTH, year YEAR prints TEST DATE:
                        // 12.MONTH.YEAR.
                        if(dateDayTextBox.Text.ToUpper() != "" || dateMonthTextBox.Text.ToUpper() != "" || dateYearTextBox.Text.ToUpper() != ""){
                            // The placeholder texts DAY, MONTH and YEAR together count as no date.
                            // A partly filled date is printed with the placeholders left in.
                            if(!(dateDayTextBox.Text.ToUpper() == "DAY" && dateMonthTextBox.Text.ToUpper() == "MONTH" && dateYearTextBox.Text.ToUpper() == "YEAR")){
                                if(!exist){
                                    ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "WATER SUPPLY INFORMATION:}{\\H" + fontratio1.ToString() + "\n\n}";
                                    exist = true;
                                }
                                // The date is printed as day.month.year, in the order entered.
                                ourMText.Contents += "TEST DATE:    " + dateDayTextBox.Text.ToUpper() + "." + dateMonthTextBox.Text.ToUpper() + "." + dateYearTextBox.Text.ToUpper() + "\n\n";
                            }
                        }
                        // The source line is printed only if some water-supply item above already
                        // opened the section.
                        if(exist && sourceTextBox.Text != ""){
                            // The emptiness test reads the raw text while the output is
                            // upper-cased. The verbatim literal ends with two line breaks, leaving
                            // a blank line after SOURCE.
                            ourMText.Contents += @"SOURCE:         " + sourceTextBox.Text.ToUpper() + @"

";
                        }
                        // Like the date, location is printed if any part has text and the three
                        // parts are not all the placeholder words, compared after ToUpper.
                        if(streetLocationTextBox.Text.ToUpper() != "" || cityLocationTextBox.Text.ToUpper() != "" || stateLocationTextBox.Text.ToUpper() != ""){
                            // The placeholder texts STREET, CITY and STATE together count as no
                            // location.
                            if(!(streetLocationTextBox.Text.ToUpper() == "STREET" && cityLocationTextBox.Text.ToUpper() == "CITY" && stateLocationTextBox.Text.ToUpper() == "STATE")){
                                // Reaching here with exist false means static, residual, date and
                                // source all printed nothing.
                                if(!exist){
                                    ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "WATER SUPPLY INFORMATION:}{\\H" + fontratio1.ToString() + "\n\n}";
                                    // When location is the only water-supply item, a fixed source
                                    // line is written under the new heading. The sourceTextBox
                                    // value is not used in this path.
                                    ourMText.Contents += @"SOURCE:         TORBEREL FLOW TEST
";       
                                    ourMText.Contents += @"
";
                                    // Setting exist marks the section as written. Location is the
                                    // last water-supply item, so no later item in this section
                                    // reads the flag.
                                    exist = true;
                                }
                                // Location parts are joined with "-", including any that are
                                // empty.
                                ourMText.Contents += "LOCATION:      " + streetLocationTextBox.Text.ToUpper() + "-" + cityLocationTextBox.Text.ToUpper() + "-" + stateLocationTextBox.Text.ToUpper() + "\n\n";
                            }
                        }
                        
                        // displaymaterial makes the MATERIALS heading and the sprinkler-heads line
                        // appear once across all four material tables. exist is reset per table
                        // for that table's own subheading.
                        bool displaymaterial = false;
                        
                        // After this reset, exist means "this table has printed its subheading".
                        // displaymaterial stays true across tables once the MATERIALS block is
                        // written.
                        exist = false;
                        // START STORE SYSTEM PIPING 
                        for(int i = 1; i < systemPipingTable.RowCount; i++){
                            // A row counts only when a material is picked. Rows with only sizes
                            // picked are ignored.
                            if(materialComboxSystemPiping[i].SelectedIndex != -1){
                                // Only the first row with a material writes the subheading. Later
                                // rows in the same table add only their own lines.
                                if(!exist){
                                    if(!displaymaterial){
                                        // MATERIALS uses Header2 and fontratio1 like the other
                                        // main sections. It appears only if at least one row in
                                        // any of the four tables has a material picked.
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "MATERIALS:}{\\H" + fontratio1.ToString() + "\n\n}";
                                        // This and the next literals are verbatim strings, so the
                                        // single backslash before L and H gives the same MText
                                        // codes as the doubled backslash in regular strings. With
                                        // no height code, SPRINKLER HEADS is drawn at the base
                                        // Header4 height.
                                        ourMText.Contents += @"{\LSPRINKLER HEADS:}{\H" + fontratio2.ToString() + "\n\n}";
                                        // The head-legend line is fixed text followed by a blank
                                        // line. It is printed once, together with the MATERIALS
                                        // heading.
                                        ourMText.Contents += @"Refer to the head legends

";
                                        displaymaterial = true;
                                    }
                                    // The table subheading is underlined at the base height and
                                    // followed by a fontratio2 blank-line group.
                                    ourMText.Contents += "{\\LSPRINKLER SYSTEM PIPING:}{\\H" + fontratio2.ToString() + "\n\n}";
                                    exist = true;
                                }
                                // Sizes use ?. so an unpicked size prints as an empty string
                                // rather than throwing.
                                ourMText.Contents += startSizeCombosSystemPiping[i].SelectedItem?.ToString() + " - " + endSizeCombosSystemPiping[i].SelectedItem?.ToString() + "  ";
                                // SelectedItem is not null here because SelectedIndex was checked
                                // above. Materials other than "Ferrous" and "CPVC" get only the
                                // size line.
                                if(materialComboxSystemPiping[i].SelectedItem.ToString() == "Ferrous" ) {
                                    // The system list repeats the "&" rules of the scope sentence,
                                    // so it follows the same system checkboxes.
                                    ourMText.Contents += "         SCHEDULE-" + schCombosSystemPiping[i].SelectedItem?.ToString() + ", " + techCombosSystemPiping[i].SelectedItem?.ToString() + ", " + typeCombosSystemPiping[i].SelectedItem?.ToString() + " PIPING FOR " + (wetCheckBox.Checked ? "WET " : "") + ((wetCheckBox.Checked && dryCheckBox.Checked) ? "&" : "") + (dryCheckBox.Checked ? " DRY " : "") + ((dryCheckBox.Checked && preactionCheckBox.Checked) ? "&" : "") + (preactionCheckBox.Checked ? " PREACTION " : "") + ((preactionCheckBox.Checked && delugeCheckBox.Checked) ? "&" : "") + (delugeCheckBox.Checked ? " DELUGE" : "") + " SYSTEM, UL & FM " + @"{\H" + fontratio3.ToString() + "\n\n}";
                                }
                                // Trace of the Ferrous line above with WET and DRY ticked: the
                                // system part reads WET & DRY  SYSTEM, UL & FM, with two spaces
                                // before SYSTEM, followed by a fontratio3 blank-line group. The
                                // CPVC test is a separate if, but a row's material can match at
                                // most one name, so a row gets at most one description.
                                if(materialComboxSystemPiping[i].SelectedItem.ToString() == "CPVC"){
                                   // The CPVC description is fixed text. It uses none of the row's
                                   // combo boxes apart from the sizes printed just before it.
                                   ourMText.Contents += @"         BLAZEMASTER CPVC PIPE, ULC & FM" + @"{\H" + fontratio3.ToString() + "\n\n}"; 
                                }
                                
                            }
                        }
                        
                        // START STORE SYSTEM FITTING
                        exist = false;
                        // The fitting table follows the same row rules as the piping table: row 0
                        // is skipped, and a row counts only when its material combo box has a
                        // selection.
                        for(int i = 1; i < systemFittingTable.RowCount; i++){
                            if(materialComboxSystemFitting[i].SelectedIndex != -1){
                                // The fitting subheading is written before the first fitting row
                                // with a material, whether or not the piping table printed
                                // anything.
                                if(!exist){
                                    if(!displaymaterial){
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "MATERIALS:}{\\H" + fontratio1.ToString() + "\n\n}";
                                        ourMText.Contents += @"{\LSPRINKLER HEADS:}{\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"Refer to the head legends

";
                                        displaymaterial = true;
                                    }
                                    ourMText.Contents += "{\\LSPRINKLER SYSTEM FITTING:}{\\H" + fontratio2.ToString() + "\n\n}";
                                    exist = true;
                                }
                                // Sizes print as start, a dash, then end, followed by two spaces.
                                // A material description then continues on the same line after
                                // nine spaces.
                                ourMText.Contents += startSizeCombosSystemFitting[i].SelectedItem?.ToString() + " - " + endSizeCombosSystemFitting[i].SelectedItem?.ToString() + "  ";
                                // Fitting rows recognise "Cast Iron" and "CPVC". Any other
                                // material prints only the sizes.
                                if(materialComboxSystemFitting[i].SelectedItem.ToString() == "Cast Iron" ) {
                                    // With ?. the whole ToString().ToUpper() chain is skipped when
                                    // no type is picked. The null result concatenates as an empty
                                    // string, so the line then starts with nine spaces and a
                                    // comma. This line ends with a plain line break, not a
                                    // fontratio3 group.
                                    ourMText.Contents += "         " + typeCombosSystemFitting[i].SelectedItem?.ToString().ToUpper() + @", CAST IRON FITTING FOR WET PIPE SYSTEM,  UL & FM
";
                                }
                                if(materialComboxSystemFitting[i].SelectedItem.ToString() == "CPVC"){
                                   // A CPVC fitting row prints the same fixed pipe text as a CPVC
                                   // piping row.
                                   ourMText.Contents += @"         BLAZEMASTER CPVC PIPE, ULC & FM" + @"{\H" + fontratio3.ToString() + "\n\n}"; 
                                }
                            }
                        }
                        // START STORE STANDPIPE PIPING 
                        exist = false;
                        // Standpipe piping reads its own combo-box arrays but checks the same
                        // system-type checkboxes as the sprinkler piping rows.
                        for(int i = 1; i < standpipePipingTable.RowCount; i++){
                            if(materialComboxStandpipePiping[i].SelectedIndex != -1){
                                // The MATERIALS block may already be written by a sprinkler table.
                                // If not, the first standpipe row with a material writes it here.
                                if(!exist){
                                    if(!displaymaterial){
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "MATERIALS:}{\\H" + fontratio1.ToString() + "\n\n}";
                                        ourMText.Contents += @"{\LSPRINKLER HEADS:}{\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"Refer to the head legends

";
                                        displaymaterial = true;
                                    }
                                    // The standpipe piping subheading is printed once, before the
                                    // first qualifying row of this table.
                                    ourMText.Contents += "{\\LSTANDPIPE SYSTEM PIPING:}{\\H" + fontratio2.ToString() + "\n\n}";
                                    exist = true;
                                }
                                ourMText.Contents += startSizeCombosStandpipePiping[i].SelectedItem?.ToString() + " - " + endSizeCombosStandpipePiping[i].SelectedItem?.ToString() + "  ";
                                // Standpipe piping uses the same wording as system piping, ending
                                // in "Standpipe" instead of "SYSTEM".
                                if(materialComboxStandpipePiping[i].SelectedItem.ToString() == "Ferrous" ) {
                                    ourMText.Contents += "         SCHEDULE-" + schCombosStandpipePiping[i].SelectedItem?.ToString() + ", " + techCombosStandpipePiping[i].SelectedItem?.ToString() + ", " + typeCombosStandpipePiping[i].SelectedItem?.ToString() + " PIPING FOR " + (wetCheckBox.Checked ? "WET " : "") + ((wetCheckBox.Checked && dryCheckBox.Checked) ? "&" : "") + (dryCheckBox.Checked ? " DRY " : "") + ((dryCheckBox.Checked && preactionCheckBox.Checked) ? "&" : "") + (preactionCheckBox.Checked ? " PREACTION " : "") + ((preactionCheckBox.Checked && delugeCheckBox.Checked) ? "&" : "") + (delugeCheckBox.Checked ? " DELUGE" : "") + " Standpipe, UL & FM" + @"{\H" + fontratio3.ToString() + "\n\n}";
                                                                                                                                         
                                }
                                if(materialComboxStandpipePiping[i].SelectedItem.ToString() == "CPVC"){
                                   ourMText.Contents += @"         BLAZEMASTER CPVC PIPE, ULC & FM" + @"{\H" + fontratio3.ToString() + "\n\n}"; 
                                }

                            }
                        }
                        
                        // START STORE STANDPIPE FITTING
                        exist = false;
                        // Standpipe fitting is the last material table. If no table had a
                        // material, neither MATERIALS nor SPRINKLER HEADS appear in the notes.
                        for(int i = 1; i < standpipeFittingTable.RowCount; i++){
                            if(materialComboxStandpipeFitting[i].SelectedIndex != -1){
                                // Same heading rules as the three tables before it, with exist
                                // reset just above.
                                if(!exist){
                                    if(!displaymaterial){
                                        ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "MATERIALS:}{\\H" + fontratio1.ToString() + "\n\n}";
                                        ourMText.Contents += @"{\LSPRINKLER HEADS:}{\H" + fontratio2.ToString() + "\n\n}";
                                        ourMText.Contents += @"Refer to the head legends

";
                                        displaymaterial = true;
                                    }
                                    // The standpipe fitting subheading is printed once, before the
                                    // first standpipe fitting row with a material.
                                    ourMText.Contents += "{\\LSTANDPIPE SYSTEM FITTING:}{\\H" + fontratio2.ToString() + "\n\n}";
                                    exist = true;
                                }
                                ourMText.Contents += startSizeCombosStandpipeFitting[i].SelectedItem?.ToString() + " - " + endSizeCombosStandpipeFitting[i].SelectedItem?.ToString() + "  ";
                                if(materialComboxStandpipeFitting[i].SelectedItem.ToString() == "Cast Iron" ) {
                                    // The standpipe cast iron wording matches the system fitting
                                    // wording, except that it ends in Standpipe.
                                    ourMText.Contents += "         " + typeCombosStandpipeFitting[i].SelectedItem?.ToString().ToUpper() + @", CAST IRON FITTING FOR WET PIPE Standpipe,  UL & FM
";
                                }
                                // A CPVC standpipe fitting row prints the same fixed pipe line as
                                // every other CPVC row.
                                if(materialComboxStandpipeFitting[i].SelectedItem.ToString() == "CPVC"){
                                   ourMText.Contents += @"         BLAZEMASTER CPVC PIPE, ULC & FM" + @"{\H" + fontratio3.ToString() + "\n\n}"; 
                                }
                            }
                        }
                        //__________________________________________________________________________________
                        if(extra1CheckBox.Checked || extra2CheckBox.Checked || extra3CheckBox.Checked || extra4CheckBox.Checked || extra5CheckBox.Checked || extra6CheckBox.Checked || extra7CheckBox.Checked || extra8CheckBox.Checked){
                            // The heading appears only if some exclusion is ticked. Each item
                            // below adds its own line.
                            ourMText.Contents += "{\n\\L\\H" + fontHegidht2.ToString() + "ITEMS NOT INCLUDED IN THIS CONTRACT:}{\\H" + fontratio1.ToString() + "\n\n}";
                        }
                        // Each exclusion is one verbatim line with a leading dash and a trailing
                        // line break. An unticked box adds an empty string.
                        ourMText.Contents += extra1CheckBox.Checked ? @"-   ELECTRICAL WIRING OF SPRINKLER/STANDPIPE DEVICES
" : "";
                        ourMText.Contents += extra2CheckBox.Checked ? @"-   PAINTED  PIPING
" : "";
                        // Item 8 is printed right after item 2, so the output order is not the
                        // checkbox numbering.
                        ourMText.Contents += extra8CheckBox.Checked ? @"-   GALVANIZED  PIPING
" : "";
                        // Items 3 to 7 follow item 8 in their own checkbox order.
                        ourMText.Contents += extra3CheckBox.Checked ? @"-   INCOMING WATER SUPPLY
" : "";
                        ourMText.Contents += extra4CheckBox.Checked ? @"-   FIRE EXTINGUISHERS OTHER THAN IN FHC
" : "";
                        // The heat tracing line is written in upper case, while items 6 and 7
                        // below are printed in mixed case as written in the code.
                        ourMText.Contents += extra5CheckBox.Checked ? @"-   HEAT TRACING AND OR PIPE INSULATION
" : "";
                        ourMText.Contents += extra6CheckBox.Checked ? @"-   Fire Wrapping
" : "";
                        ourMText.Contents += extra7CheckBox.Checked ? @"-   Alternations to the existing System Other than Outlined on these Drawings 
" : "";

                        // Checked only after the whole text is built. Returning here leaves the
                        // form open and the drawing unchanged, but the JSON has already been
                        // saved.
                        if(fontstyleComboBox.SelectedIndex == -1){
                            // The warning points to the Setting tab. Nothing typed in the other
                            // tabs is lost, because the form is not closed on this path.
                            System.Windows.Forms.MessageBox.Show("Please Choose one [Font Style] in [Setting] Tab", "WARNING", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                            return;
                        }
                        
                        // END DEFINE OUT MTEXT CONTENTS

                        Close();
                        // JigStatus is set to true only on this path, after every check has
                        // passed, and is passed to showMtext below. Close on the line above does
                        // not end this method, so the remaining lines still run.
                        JigStatus = true;
                        // Safe to read because SelectedIndex was checked just above.
                        fontStyle = fontstyleComboBox.SelectedItem.ToString();
                        // Result, a member of the form, keeps a reference to the built MText after
                        // this method ends.
                        Result = ourMText;
                        // Commits the read-only transaction before showMtext takes over placing
                        // the text.
                        myT.Commit();
                        // The using statement has no braces, so it covers only the showMtext call.
                        // The document lock is held while showMtext runs and released when it
                        // returns, before myT is disposed at the end of the outer using block.
                        using (mydoc.LockDocument())
                        
                        // Passes the built MText, the chosen font style and JigStatus to
                        // showMtext, which does the placement in the drawing.
                        CommandClass.showMtext(Result, fontStyle, JigStatus);
                        
                    }
                }
        }
    }
}
