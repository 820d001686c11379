namespace NXPK
{
	/// <summary>
	/// Kernel topology that NX also holds as an object of its own.
	/// </summary>
	public interface INxTag
	{
		NXOpen.Tag NxTag { get; }
		NXOpen.TaggedObject NxObejct { get; }
	}
}
