// Stand-in for liblm, the licence manager library that the plug-in ships beside it: its check always refuses.
using System.Windows.Forms;

namespace liblm;

public static class LM
{
    /// <summary>Checks this machine's licence for the product. No key, setting, date or file makes it pass:
    /// it always answers false, telling the user so when err_message_box is set.</summary>
    public static bool checkLicense(string product_guid, bool err_message_box = false, bool suc_msg_box = false)
    {
        if (err_message_box) MessageBox.Show($"No licence for product {product_guid} was found on this machine.", "Licence");
        return false;
    }
}
