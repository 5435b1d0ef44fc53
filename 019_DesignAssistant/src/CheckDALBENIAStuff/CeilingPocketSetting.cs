/*
 * Holds one static, process-wide flag, ShouldForce, which starts false.
 */
namespace Design_Assistant.CheckDALBENIAStuff
{
  internal class CeilingPocketSetting
  {
    public static bool ShouldForce { get; set; } = false;
  }
}
