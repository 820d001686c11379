namespace NXPK
{
	/// <summary>
	/// Possible enclosure types at an edge.
	/// </summary>
	public enum Enclosure
	{
		/// <summary>
		/// Values match the kernel enclosure codes used in the EdgeType cast.
		/// </summary>
		Inside = 5701,
		Outside = 5702,
		On = 5703,
	}
}
