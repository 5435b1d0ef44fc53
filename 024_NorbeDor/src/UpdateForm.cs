namespace NorbeDor;

/// <summary>
/// Tells the user that a newer version of the sprinkler module is available.
/// </summary>
public class UpdateForm() : CustomMessageBoxForm(
    "A new version of the BRAVOTRA Sprinkler Module is available. Ask your supplier for the installer.", "Check Update");
