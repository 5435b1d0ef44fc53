using liblm;

namespace NorbeDor.LIC;

/// <summary>
/// Asks the licence manager (liblm, shipped beside the plug-in) whether this machine holds a licence for the
/// sprinkler module.
/// </summary>
public static class LicenseChecker
{
    /// <summary>The product's identifier with the licence manager.</summary>
    public const string ProductGuid = "6f1c2a4e-7d3b-4c55-9a0e-2b8d41f3c7a9";

    /// <summary>
    /// Runs the check off the caller's thread, so that callers on the CAD host's thread may wait on Result.
    /// </summary>
    public static Task<bool> CheckLicenseOnline() => Task.Run(() => LM.checkLicense(ProductGuid, false, false));
}
