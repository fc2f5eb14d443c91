namespace prileno.vCCCommonLib.Helper.DifferenceHelper
{
	/// <summary>
	/// How finely tuned do you want the Difference engine?
	/// </summary>
	public enum DiffEngineLevel
	{
		/// <summary>
		/// Higher values trade speed for a more exact diff.
		/// </summary>
		FastImperfect = 0,
		Medium = 1,
		SlowPerfect = 2
	}
}
