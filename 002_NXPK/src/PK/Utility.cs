using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	/// <summary>
	/// The bridge between NX objects and the kernel tags they stand on. NX keeps the table that
	/// relates the two; each call hands on to it.
	/// </summary>
	public static class Utility
	{
		/// <summary>
		/// The kernel body, face or edge of an NX object. NX throws for a tag it doesn't know.
		/// </summary>
		public static TOPOL_t AskPsTagOfObject(Tag nxObject)
		{
			return NXObjectManager.AskPsTagOfObject(nxObject);
		}

		/// <summary>
		/// A new kernel curve trimmed to the NX curve or edge. NX throws for an object with no curve.
		/// </summary>
		public static CURVE_t CreatePsTrimmedCurve(Tag curveOrEdge)
		{
			return NXObjectManager.CreatePsTrimmedCurve(curveOrEdge);
		}

		/// <summary>
		/// The NX object of a kernel entity, or Tag.Null when NX holds none.
		/// </summary>
		public static Tag AskObjectOfPsTag(ENTITY_t psEntity)
		{
			return NXObjectManager.AskObjectOfPsTag(psEntity);
		}

		/// <summary>
		/// Makes the NX object of a kernel body; NX gives its faces and edges objects too.
		/// </summary>
		public static Tag CreateObjFromPsTag(BODY_t psBody)
		{
			return NXObjectManager.CreateObjFromPsTag(psBody);
		}
	}
}
