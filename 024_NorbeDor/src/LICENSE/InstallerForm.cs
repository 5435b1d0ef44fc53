using System.Windows.Forms;

namespace NorbeDor.LICENSE;

/// <summary>
/// Tells the user how to license the sprinkler module on this machine.
/// </summary>
public class InstallerForm() : CustomMessageBoxForm(
    "The BRAVOTRA Sprinkler Module is not licensed on this machine. Ask your supplier for a licence, install it with the licence manager, then run BRAVOTRAActivate.",
    "BRAVOTRA Sprinkler Module Activation", "closeButton", "Close", DialogResult.Cancel);
