/*
 * Holds one calculation outcome. NFPA13D and NFPA13R fill only AValue, Message and LongMessage.
 */
namespace CeilingApps
{
    /// <summary>
    /// calculation results
    /// </summary>
    public class Result
    {
        public string Message { get; set; }
        public double AValue { get; set; }
        public double BValue { get; set; }
        public string LongMessage { get; set; }
        public string ShortMessage { get; set; }
        public double AllowedOtherMinimumDistance { get; set; }
    }
}
