/*
 * Wraps a kernel fin handle as a Fin, adding only conversions to and from PK.FIN_t and the array
 * helpers that Edge.Fins and Loop.Fins use to turn kernel buffers into Fin arrays and free them.
 */
namespace NXPK
{
	public class Fin : Topol
	{
		protected internal Fin(int fin) : 
				base(fin)
		{
		}

		public static implicit operator Fin(PK.FIN_t psEntity)
		{
			// A null handle maps to null; otherwise a new wrapper is built each time.
			return psEntity != PK.FIN_t.@null ? new Fin(psEntity) : null;
		}

		public static implicit operator PK.FIN_t(Fin entity)
		{
			return entity != null ? new PK.FIN_t(entity.Tag) : PK.FIN_t.@null;
		}

		public static unsafe Fin[] GetArrayFromPtr(PK.FIN_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Fin[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Fin)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Fin[] GetArrayFromArrayPtr(PK.FIN.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.FIN.array_t GetArrayPtrFromArray(Fin[] array)
		{
			PK.FIN_t* ptr = GetPtrFromArray(array);
			return new PK.FIN.array_t(ptr, array.Length);
		}
	}
}
