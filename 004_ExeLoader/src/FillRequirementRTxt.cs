using System.Text.RegularExpressions;
using System.Windows.Forms;
using ExeLoader.Enums;

namespace ExeLoader;

/// <summary>
/// The "Related Requirements" text of an occupancy tab: every section and table of the code that the
/// tab's sprinkler panels cite (their titles and rows), each once, in the order shown.
/// </summary>
public static class FillRequirementRTxt
{
    private static readonly Regex Reference = new(@"(Table )?\d+(\.\d+)+(\(\w+\))*( ?\[NFPA 13\])?");

    public static string Fill(RichTextBox richTextBox, TabPage tabPage, NFPACode nfpaCode, Edition edition)
    {
        var references = new List<string>();
        foreach (Control panel in tabPage.Controls)
        {
            if (panel is Panel)
                Collect(panel, references);
        }
        string code = nfpaCode.ToString().Replace("NFPA", "NFPA ") + " (" + edition.ToString().Replace("Year", "") + ")";
        return references.Count == 0 ? "" : code + ": " + string.Join(", ", references);
    }

    private static void Collect(Control parent, List<string> references)
    {
        foreach (Control c in parent.Controls)
        {
            if (c is Label)
            {
                foreach (Match m in Reference.Matches(c.Text))
                {
                    string reference = m.Value.Replace(" [", "[").Replace("[", " [");
                    if (!references.Contains(reference))
                        references.Add(reference);
                }
            }
            Collect(c, references);
        }
    }
}
