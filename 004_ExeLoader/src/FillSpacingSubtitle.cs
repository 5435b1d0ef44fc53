using System.Drawing;
using System.Windows.Forms;
using ExeLoader.Enums;

namespace ExeLoader;

/// <summary>
/// Adds the spacing rows under a "Spacing:" title: one label per caption of
/// FillSubtitleInPanel.SpacingSubtitle ("Maximum"/"Minimum", or the three standard spray sidewall
/// captions) with the matching field of the selected code and edition table.
/// </summary>
public class FillSpacingSubtitle
{
    public FillSpacingSubtitle(FormResult formResults, Panel panel, Label titleLabel)
    {
        var (type, category) = (formResults.SprinklerType, formResults.CategoryNumber);
        string[] values;
        if (formResults.SprinklerOrientation == SprinklerOrientation.Upright)
        {
            UprightSprinklerProperties upright = (formResults.NFPACode, formResults.Edition) switch
            {
                (NFPACode.NFPA13, Edition.Year2013) => NFPA13Edition2013.Upright(type, category),
                (NFPACode.NFPA13, Edition.Year2016) => NFPA13Edition2016.Upright(type, category),
                (NFPACode.NFPA13R, Edition.Year2013) => NFPA13REdition2013.Upright(type, category),
                (NFPACode.NFPA13R, Edition.Year2016) => NFPA13REdition2016.Upright(type, category),
                (NFPACode.NFPA13D, Edition.Year2013) => NFPA13DEdition2013.Upright(type, category),
                _ => NFPA13DEdition2016.Upright(type, category),
            };
            values = [upright.MaxSpacing, upright.MinSpacing];
        }
        else
        {
            SidewallSprinklerProperties sidewall = (formResults.NFPACode, formResults.Edition) switch
            {
                (NFPACode.NFPA13, Edition.Year2013) => NFPA13Edition2013.Sidewall(type, category),
                (NFPACode.NFPA13, Edition.Year2016) => NFPA13Edition2016.Sidewall(type, category),
                (NFPACode.NFPA13R, Edition.Year2013) => NFPA13REdition2013.Sidewall(type, category),
                (NFPACode.NFPA13R, Edition.Year2016) => NFPA13REdition2016.Sidewall(type, category),
                (NFPACode.NFPA13D, Edition.Year2013) => NFPA13DEdition2013.Sidewall(type, category),
                _ => NFPA13DEdition2016.Sidewall(type, category),
            };
            values = type == SprinklerType.StandardSpray
                ? [sidewall.MaxDistAlongWall, sidewall.MaxRoomWidth, sidewall.MinSpacing]
                : [sidewall.MaxSpacing, sidewall.MinSpacing];
        }
        var captions = FillSubtitleInPanel.SpacingSubtitle(formResults.SprinklerOrientation, type);
        int y = titleLabel.Location.Y + titleLabel.Height + 2;
        for (int i = 0; i < captions.Count; i++)
        {
            Label row = new Label();
            row.Name = "subtitle2";
            row.AutoSize = true;
            row.ForeColor = Color.SteelBlue;
            row.Font = new Font("Arial", 8, FontStyle.Regular);
            row.Location = new Point(titleLabel.Location.X, y);
            row.MaximumSize = new Size(panel.Width - titleLabel.Location.X - 8, 0);
            row.Text = $"{captions[i]}: {values[i]}";
            panel.Controls.Add(row);
            y += row.PreferredSize.Height + 2;
        }
    }
}
