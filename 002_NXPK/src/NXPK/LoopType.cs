namespace NXPK
{
	/// <summary>
	/// Loop.Type: the kernel's loop types by the kernel's numbers. Vertex, wire and error loops
	/// read as Unknown.
	/// </summary>
	public enum LoopType
	{
		Unknown = 0,
		Outer = PK.LOOP.type_t.outer_c,
		Inner = PK.LOOP.type_t.inner_c,
		Winding = PK.LOOP.type_t.winding_c,
	}
}
