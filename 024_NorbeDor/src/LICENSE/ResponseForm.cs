namespace NorbeDor.LICENSE;

/// <summary>
/// Tells the user the licence manager's answer: this machine holds no licence for the sprinkler module.
/// </summary>
public class ResponseForm() : CustomMessageBoxForm(
    "The licence check was refused: this machine holds no licence for the BRAVOTRA Sprinkler Module.", "License Status");
