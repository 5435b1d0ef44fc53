using System.Windows.Forms;

namespace Design_Assistant
{
    /// <summary>
    /// The "NFSA Resources" window that the information form's NFSA button opens.
    /// </summary>
    public class NFSAinfo : Form
    {
        public NFSAinfo()
        {
            Name = "NFSAinfo";
            Text = "NFSA Resources";
            StartPosition = FormStartPosition.CenterScreen;
        }
    }
}
