/*
 * Builds the small steel-blue label that sits under a section title in a panel and fills it with
 * the code reference for that section. The constructor does the whole job and leaves the result in
 * Label. The title's exact text picks the section. The chosen NFPA code, edition and sprinkler
 * orientation in FormResult then pick which static lookup class and method supply the reference
 * text, and the sprinkler type and category are passed through to that lookup. Spacing titles are
 * handed to FillSpacingSubtitle, and their label is not added to the panel here. SpacingSubtitle
 * separately returns the row captions a spacing block needs for an orientation and sprinkler type.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    /// <summary>
    /// All work happens once, in the constructor, and no instance method rebuilds the label, so a
    /// changed selection needs a new instance.
    /// </summary>
    public class FillSubtitleInPanel
    {
        /// <summary>
        /// This is a public, mutable field rather than a property. The initializer's Label is
        /// replaced as soon as the constructor runs. After construction the field refers to the
        /// label FillSubtitleLabel built, which is also a child of the panel for every title except
        /// "Spacing:".
        /// </summary>
        public Label Label = new Label();
        /// <summary>
        /// titleLabel must already have its final Location and Height, because the subtitle's
        /// position is computed from them once and does not follow the title if it moves later.
        /// </summary>
        public FillSubtitleInPanel(Label titleLabel, FormResult FormResults, Panel panel)
        {
            Label = FillSubtitleLabel(titleLabel, FormResults, panel);
        }

        /// <summary>
        /// Creates a fresh label, positions and styles it, and fills Name and Text through four
        /// nested switches: title text, NFPA code, edition, orientation. It then attaches the label
        /// to the panel unless the title is the spacing one. Combinations that no case lists fall
        /// through with no Name or Text set, and for a non-spacing title that label is still added.
        /// </summary>
        private Label FillSubtitleLabel(Label titleLabel, FormResult FormResults, Panel panel)
        {
            // A new label on every call; the existing Label field's object is not reused.
            Label subtitle = new Label();

            // Places the subtitle directly below the title with a 2-pixel gap. For example, a
            // title at (10, 40) with Height 13 gives a subtitle at (10, 55).
            subtitle.Location = new Point(titleLabel.Location.X, titleLabel.Location.Y + titleLabel.Height + 2);
            subtitle.AutoSize = true;
            subtitle.ForeColor = Color.SteelBlue;
            subtitle.Font = new Font("Arial", 8, FontStyle.Regular);
            subtitle.AutoSize = true;

            // Matching is exact and case-sensitive on the title's text, colon included. A title
            // worded any other way matches no case and gets a subtitle with no text.
            switch (titleLabel.Text)
           {
                // Protection-area rows set Name to "subtitle1" and take only the ProtectionArea
                // string from the properties object returned by the lookup for the selected code
                // and edition.
                case "Protection Area:":
                    // Code, then edition, then orientation choose one of twelve static calls.
                    // NFPA13, NFPA13R and NFPA13D each have a 2013 and a 2016 class, and each
                    // class has an Upright and a Sidewall method.
                    switch (FormResults.NFPACode)
                    {
                        case NFPACode.NFPA13:
                            // Only Year2013 and Year2016 have cases; any other Edition leaves the
                            // label unnamed and without text.
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    // An orientation other than Upright or Sidewall matches no
                                    // case, leaving the subtitle unnamed and without text.
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            // The lookup receives the sprinkler type and category
                                            // exactly as stored in FormResult, and only one string
                                            // of its result is kept.
                                            subtitle.Text = NFPA13Edition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13Edition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13Edition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13Edition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;
                            }
                            break;
                        // NFPA13R follows the same structure; only the lookup classes change.
                        case NFPACode.NFPA13R:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13REdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13REdition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13REdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13REdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;
                            }
                            break;
                        case NFPACode.NFPA13D:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            // NFPA13DEdition2013 answers here; its standard-spray
                                            // and extended-coverage entries return text tagged
                                            // "[NFPA 13]".
                                            subtitle.Text = NFPA13DEdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13DEdition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13DEdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle1";
                                            subtitle.Text = NFPA13DEdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).ProtectionArea;
                                            break;
                                    }
                                    break;
                            }
                            break;
                    }
                  
                    break;
                // Spacing rows are drawn by FillSpacingSubtitle, constructed with the same form
                // results, panel and title. The new object is not stored, so whatever it
                // contributes comes from its constructor. In the NFPA13 branches nothing else
                // happens, and the returned label stays unnamed and without text.
                case "Spacing:":
                    switch (FormResults.NFPACode)
                    {
                        case NFPACode.NFPA13:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            // Both orientation cases make the identical call, so
                                            // for NFPA13 the orientation does not change what
                                            // happens here.
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            break;
                                    }
                                    break;
                            }
                            break;
                        case NFPACode.NFPA13R:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        // For NFPA13R and NFPA13D the spacing helper runs first.
                                        // The returned label then also gets Name "subtitle2" and
                                        // the lookup's Spacing text. This class still does not add
                                        // that label to the panel; callers reach it only through
                                        // the Label field.
                                        case SprinklerOrientation.Upright:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13REdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13REdition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13REdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13REdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                    }
                                    break;
                            }
                            break;
                        case NFPACode.NFPA13D:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            // NFPA13DEdition2013 gives a residential upright
                                            // selection the Spacing "Maximum:
                                            // 8.1.3.1.1\r\nMinimum: 8.1.3.1.1", so the label's
                                            // text spans two lines.
                                            subtitle.Text = NFPA13DEdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13DEdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            new FillSpacingSubtitle(FormResults, panel, titleLabel);
                                            subtitle.Name = "subtitle2";
                                            subtitle.Text = NFPA13DEdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).Spacing;
                                            break;
                                    }
                                    break;
                            }
                            break;
                    }
                  
                    break;
                // Temperature rows mirror the protection-area structure, using Name "subtitle3"
                // and the properties' TempratureRating member, spelled as it stands.
                case "Temperature Rating:":
                    switch (FormResults.NFPACode)
                    {
                        case NFPACode.NFPA13:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13Edition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13Edition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13Edition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13Edition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;
                            }
                            break;
                        case NFPACode.NFPA13R:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13REdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13REdition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13REdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13REdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;
                            }
                            break;
                        case NFPACode.NFPA13D:
                            switch (FormResults.Edition)
                            {
                                case Edition.Year2013:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13DEdition2013.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13DEdition2013.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;

                                case Edition.Year2016:
                                    switch (FormResults.SprinklerOrientation)
                                    {
                                        case SprinklerOrientation.Upright:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13DEdition2016.Upright(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                        case SprinklerOrientation.Sidewall:
                                            subtitle.Name = "subtitle3";
                                            subtitle.Text = NFPA13DEdition2016.Sidewall(FormResults.SprinklerType, FormResults.CategoryNumber).TempratureRating;
                                            break;
                                    }
                                    break;
                            }
                            break;
                    }
                   
                    break;
            }
            // Only the spacing title keeps its label out of the panel. For every other title,
            // matched or not, the label becomes a child of panel at the computed location.
            if (titleLabel.Text != "Spacing:")
            {
                panel.Controls.Add(subtitle);
            }

            // The label is returned even when it was not added, so the constructor's Label field
            // always holds a label. Name and Text are set only on the matched paths.
            return subtitle;          
        }

        /// <summary>
        /// Returns the captions for a spacing block's rows, chosen by orientation and, for Sidewall
        /// only, by sprinkler type. It reads no FormResult, title or panel, so it can be called
        /// without an instance.
        /// </summary>
        internal static List<string> SpacingSubtitle(SprinklerOrientation sprinklerOrientation, SprinklerType sprinklerType)
        {
            // An orientation other than Upright or Sidewall returns this list unchanged, which is
            // empty.
            List<string> subtitleList = new List<string>();

            switch (sprinklerOrientation)
            {
                case SprinklerOrientation.Upright:
                    // Upright gives two captions whatever the sprinkler type.
                    subtitleList = new List<string>() { "Maximum", "Minimum" };
                    break;
                case SprinklerOrientation.Sidewall:
                    // StandardSpray is the only sidewall type with three captions. For example,
                    // Sidewall with StandardSpray gives Count 3 and Sidewall with Residential
                    // gives Count 2. The three captions parallel the MaxDistAlongWall,
                    // MaxRoomWidth and MinSpacing fields that NFPA13DEdition2013 fills for a
                    // standard-spray sidewall.
                    if(sprinklerType != SprinklerType.StandardSpray)
                    {
                        subtitleList = new List<string>() { "Maximum", "Minimum" };
                    }
                    else
                    {
                        subtitleList = new List<string>() { "Max.Distance Along the Wall", "Max.Room Width", "Min.Spacing" };
                    }
                
                    break;
            }

            // A new list is built on every call, so a caller that changes it affects no later
            // call.
            return subtitleList;

        }



    }
}
