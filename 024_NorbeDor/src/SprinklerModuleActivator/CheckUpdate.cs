using System.Net.Http;
using System.Reflection;
using Newtonsoft.Json.Linq;
using NorbeDor.Properties;

namespace NorbeDor.SprinklerModuleActivator;

/// <summary>
/// Asks the update service for the newest version of the sprinkler module.
/// </summary>
public static class CheckUpdate
{
    /// <summary>
    /// The service at Settings.updateServiceUrl answers {"version":"x.y.z"}. Returns whether that version is
    /// newer than this plug-in's, and the version itself. Awaits without the caller's context, so that
    /// callers on the CAD host's thread may wait on Result.
    /// </summary>
    public static async Task<(bool, string)> CheckForVersion()
    {
        using var client = new HttpClient { Timeout = TimeSpan.FromSeconds(20) };
        string answer = await client.GetStringAsync(Settings.Default.updateServiceUrl).ConfigureAwait(false);
        string newest = (string)JObject.Parse(answer)["version"];
        Version current = Assembly.GetExecutingAssembly().GetName().Version;
        return (Version.Parse(newest) > current, newest);
    }
}
