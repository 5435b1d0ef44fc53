namespace PelnoFen.Enums
{
    /// <summary>
    /// Names the applications this add-in hosts.
    /// </summary>
    public enum AppsNames
    {
        AlarmCabling,
        Other
    }
}
