using System;

namespace prileno.vCCCommonLib.Helper.DifferenceHelper
{
	#region Diff Lists
	/// <summary>
	/// Defines a list that can be used with the GenericDiffEngine.
	/// </summary>
	public interface IDiffList
	{
		/// <summary>
		/// Returns an IComparable from an integer position.
		/// </summary>
		/// <param name="index">Integer position.</param>
		/// <returns>The value at the specified position.  May not be null.</returns>
		IComparable GetByIndex(int index);

		/// <summary>
		/// The length of the list.
		/// </summary>
		int Count();
	}
	#endregion

	#region Difference Span Status
	/// <summary>
	/// Specifies the status of the difference lists between Source and Destination.
	/// </summary>
	public enum DiffResultSpanStatus
	{
		/// <summary>
		/// Describes how one span of the destination list relates to the source list. NoChange is
		/// zero, which makes it the default of an uninitialized span.
		/// </summary>
		NoChange = 0,
		Replace = 1,
		DeleteSource = 2,
		AddDestination = 3
	}
	#endregion

	#region Diff Status Values
	/// <summary>
	/// Matched is positive, while both failure states are negative. Unknown marks an entry that has
	/// not been evaluated yet, as distinct from a confirmed NoMatch.
	/// </summary>
	internal enum DiffStatus
	{
		Matched = 1,
		NoMatch = -1,
		Unknown = -2
	}
	#endregion
}
