/*
 * Sets the text of one title label in a results panel from the choices held in a FormResult,
 * choosing by the label's Name. The constructor runs FillTitle once and keeps the returned label
 * in the public Label field; since Label is a reference type, that field and the caller's label
 * are the same control, already changed. For the label named Title0, FillTitle hands off to
 * UprightTitle or SidewallTitle by sprinkler orientation. Those walk sprinkler type, code, edition
 * and category to pick a one- or two-line title, and FillTitle then centres the label horizontally
 * in the panel. Title1 to Title3 get fixed captions.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;
using System.Windows.Forms;
namespace ExeLoader;
public class ChangeTitleTextInPanel
{
    /// <summary>
    /// Holds the label once the constructor has run; the new Label created here is replaced at once
    /// by the one FillTitle returns.
    /// </summary>
    public System.Windows.Forms.Label Label = new Label();
    /// <summary>
    /// All the work happens in the constructor, so give label its final Name, and for Title0 its
    /// final size, before constructing; both are read here.
    /// </summary>
    public ChangeTitleTextInPanel(FormResult formResults, System.Windows.Forms.Panel panel, System.Windows.Forms.Label label, System.Windows.Forms.Panel titlePanel)
    {
        Label = FillTitle(panel, formResults, label, titlePanel);
    }
    /// <summary>
    /// Picks the caption by an exact, case-sensitive match on label.Name; a label with any other
    /// name comes back unchanged. Always returns the same label object it was given.
    /// </summary>
    private Label FillTitle(System.Windows.Forms.Panel panel, FormResult formResults, System.Windows.Forms.Label label, System.Windows.Forms.Panel titlePanel)
    {
        switch(label.Name)
        {
            case "Title0":
                // An orientation other than Upright or Sidewall leaves the text as it was, but the
                // label is still centred below.
                switch(formResults.SprinklerOrientation)
                {
                    case SprinklerOrientation.Upright: label = UprightTitle(formResults, label, titlePanel); break;
                    case SprinklerOrientation.Sidewall: label = SidewallTitle(formResults, label, titlePanel); break;
                }
                // Centres the label while keeping its Y; this runs after the text is set, so the
                // width reflects the new title if the label sizes itself to its text. A panel 400
                // wide and a label 151 wide give X = (400 - 151) / 2 = 124 after integer division.
                // A label 400 wide in a panel 300 wide gets X = -50.
                label.Location = new System.Drawing.Point((panel.Width - label.Width) / 2, label.Location.Y);
                break;
            // Title1 to Title3 get fixed one-line captions whatever the form results hold.
            case "Title1":
                label.Text = "Protection Area:";
                break;
            case "Title2":
                label.Text = "Temperature Rating:";
                break;
            case "Title3":
                label.Text = "Spacing:";
                break;
        }
        return label;
    }
    /// <summary>
    /// Selects the sidewall title through four nested switches: sprinkler type, then NFPACode, then
    /// Edition, then CategoryNumber. The first line of each title names the sprinkler kind. Where a
    /// second line follows the CR LF break, it lists bracketed numbers that vary by code, edition
    /// and category. Any combination without a case, and the cases that only break, keep whatever
    /// text the label already had.
    /// </summary>
    private Label SidewallTitle(FormResult formResults, System.Windows.Forms.Label label, System.Windows.Forms.Panel titlePanel)
    {
        switch (formResults.SprinklerType)
        {
            case SprinklerType.Extendedcoverage:
                switch (formResults.NFPACode)
                {
                    // Under NFPA13 the title has one line only, and edition and category are not
                    // read.
                    case NFPACode.NFPA13:
                        label.Text = "QR Extended Coverage";
                        break;
                    case NFPACode.NFPA13R:
                        // For NFPA13R the 2013 and 2016 lists name the same numbers and differ
                        // only in separator: commas in 2013, " & " in 2016.
                        switch(formResults.Edition)
                        {
                            case Edition.Year2013:
                                // Categories One, Three and Four share the three-number list,
                                // while Two and Five share [6.2.2]. An edition other than these
                                // two leaves the text unchanged.
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Extended Coverage\r\n[6.2.1.3],[6.2.1.3.1],[6.2.1.3.2]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Extended Coverage\r\n[6.2.1.3],[6.2.1.3.1],[6.2.1.3.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Extended Coverage\r\n[6.2.1.3],[6.2.1.3.1],[6.2.1.3.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Extended Coverage\r\n[6.2.1.3] & [6.2.1.3.1] & [6.2.1.3.2]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Extended Coverage\r\n[6.2.1.3] & [6.2.1.3.1] & [6.2.1.3.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Extended Coverage\r\n[6.2.1.3] & [6.2.1.3.1] & [6.2.1.3.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                }
                                break;
                        }
                        break;
                    // For NFPA13D only categories One, Two and Five have cases, and One only
                    // breaks, so One, Three and Four all keep the label's existing text. Both
                    // editions give the same titles.
                    case NFPACode.NFPA13D:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[7.5.5], [7.5.6.3(4)], [8.1.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[7.5.5], [7.5.6.3(4)], [8.1.2]"; break;
                                }
                                break;
                        }
                        break;
                }
                break;
            // Standard spray follows the same shape, but both editions give identical text here.
            // Category One joins its two numbers with " & ", Two lists two numbers, and Three to
            // Five list [6.2.2].
            case SprinklerType.StandardSpray:
                switch (formResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        label.Text = "QR Standard Spray";
                        break;
                    case NFPACode.NFPA13R:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Standard Spray\r\n[6.2.1.3] & [6.2.1.3.1]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[6.2.2], [7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Standard Spray\r\n[6.2.1.3] & [6.2.1.3.1]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[6.2.2], [7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                }
                                break;
                        }
                        break;
                    case NFPACode.NFPA13D:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[7.5.5], [7.5.6.3(4)], [8.1.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[7.5.5], [7.5.6.3(4)], [8.1.2]"; break;
                                }
                                break;
                        }
                        break;
                }
                break;
            // The bare word is used for NFPA13, for NFPA13D in either edition, and for NFPA13R
            // category One. Under NFPA13R, Three and Four add lists, while Two has no case and
            // Five only breaks, so both keep the existing text.
            case SprinklerType.Residential:
                switch (formResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        label.Text = "Residential";
                        break;
                    case NFPACode.NFPA13R:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "Residential"; break;
                                    case CategoryNumber.Three: label.Text = "Residential\r\n[7.2.4.1],[6.2.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "Residential\r\n[7.3.3],[6.2.2.2], [7.3.3.1(1)]"; break;
                                    case CategoryNumber.Five: break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "Residential"; break;
                                    case CategoryNumber.Three: label.Text = "Residential\r\n[7.2.4.1],[6.2.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "Residential\r\n[7.3.3],[6.2.2.2], [7.3.3.1(1)]"; break;
                                    case CategoryNumber.Five: break;
                                }
                                break;
                        }
                        break;
                    case NFPACode.NFPA13D:
                        // NFPA13D residential does not read the category at all.
                        switch(formResults.Edition)
                        {
                            case Edition.Year2013: label.Text = "Residential"; break;
                            case Edition.Year2016: label.Text = "Residential"; break;
                        }
                        break;
                }
                break;
        }
        return label;
    }
    /// <summary>
    /// Same four-level selection as SidewallTitle, with upright-specific lists. The first lines are
    /// identical to the sidewall ones, so only the bracketed second lines tell the two orientations
    /// apart. Upright lists use commas with no spaces throughout. A change to one table does not
    /// carry over to the other.
    /// </summary>
    private Label UprightTitle(FormResult formResults, System.Windows.Forms.Label label, System.Windows.Forms.Panel titlePanel)
    {
        switch (formResults.SprinklerType)
        {
            case SprinklerType.Extendedcoverage:
                switch (formResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        label.Text = "QR Extended Coverage";
                        break;
                    case NFPACode.NFPA13R:
                        // Unlike the sidewall branch, upright NFPA13R extended coverage differs by
                        // edition: category One lists two numbers in 2013 and three in 2016.
                        switch(formResults.Edition)
                        {
                            case Edition.Year2013:
                                // Three to Five share the single [6.2.2] line here, where the
                                // sidewall branch used the longer three-number list for Three and
                                // Four.
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Extended Coverage\r\n[6.2.1.3],[6.2.1.3.1]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[6.2.2],[7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Extended Coverage\r\n[6.2.1.3],[6.2.1.3.1],[6.2.1.3.2]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[6.2.2],[7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[6.2.2]"; break;
                                }
                                break;
                        }
                        break;
                    // Only Two and Five set text, identically in both editions; One, Three and
                    // Four keep the existing text.
                    case NFPACode.NFPA13D:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[7.5.5],[7.5.6.3(4)],[8.1.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Extended Coverage\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Extended Coverage\r\n[7.5.5],[7.5.6.3(4)],[8.1.2]"; break;
                                }
                                break;
                        }
                        break;
                }
                break;
            // Standard spray upright titles match the sidewall ones number for number; only the
            // separators differ, with commas in place of " & " and no space after commas.
            case SprinklerType.StandardSpray:
                switch (formResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        label.Text = "QR Standard Spray";
                        break;
                    case NFPACode.NFPA13R:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Standard Spray\r\n[6.2.1.3],[6.2.1.3.1]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[6.2.2],[7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "QR Standard Spray\r\n[6.2.1.3],[6.2.1.3.1]"; break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[6.2.2],[7.2]"; break;
                                    case CategoryNumber.Three: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[6.2.2]"; break;
                                }
                                break;
                        }
                        break;
                    case NFPACode.NFPA13D:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[7.5.5],[7.5.6.3(4)],[8.1.2]"; break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: break;
                                    case CategoryNumber.Two: label.Text = "QR Standard Spray\r\n[7.5.4],[8.1.2]"; break;
                                    case CategoryNumber.Five: label.Text = "QR Standard Spray\r\n[7.5.5],[7.5.6.3(4)],[8.1.2]"; break;
                                }
                                break;
                        }
                        break;
                }
                break;
            case SprinklerType.Residential:
                switch (formResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        label.Text = "Residential";
                        break;
                    case NFPACode.NFPA13R:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "Residential"; break;
                                    case CategoryNumber.Three: label.Text = "Residential\r\n[7.2.4.1],[6.2.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "Residential\r\n[7.3.3],[6.2.2.2],[7.3.3.1(1)]"; break;
                                    case CategoryNumber.Five: break;
                                }
                                break;
                            case Edition.Year2016:
                                switch (formResults.CategoryNumber)
                                {
                                    case CategoryNumber.One: label.Text = "Residential"; break;
                                    case CategoryNumber.Three: label.Text = "Residential\r\n[7.2.4.1],[6.2.2.2]"; break;
                                    case CategoryNumber.Four: label.Text = "Residential\r\n[7.3.3],[6.2.2.2],[7.3.3.1(1)]"; break;
                                    case CategoryNumber.Five: break;
                                }
                                break;
                        }
                        break;
                    case NFPACode.NFPA13D:
                        switch (formResults.Edition)
                        {
                            case Edition.Year2013: label.Text = "Residential"; break;
                            case Edition.Year2016: label.Text = "Residential"; break;
                        }
                        break;
                }
                break;
        }
        // Returns the instance it was given so FillTitle can assign it back.
        return label;
    }
}
