/*
 * Wraps a kernel shell handle as a Shell, with only handle conversions and array helpers. The
 * Shells properties of Edge, Face and Vertex rely on them to build their results.
 */
namespace NXPK
{
	public class Shell : Topol
	{
		protected internal Shell(int shell) : 
				base(shell)
		{
		}
		public static implicit operator Shell(PK.SHELL_t psEntity)
		{
			// A null handle converts to null, which is how Face.Shells can hold a null entry.
			return psEntity != PK.SHELL_t.@null ? new Shell(psEntity) : null;
		}

		public static implicit operator PK.SHELL_t(Shell entity)
		{
			return entity != null ? new PK.SHELL_t(entity.Tag) : PK.SHELL_t.@null;
		}

		/// <summary>
		/// Frees the kernel buffer only after every handle is wrapped, and only when isFree is
		/// true.
		/// </summary>
		public static unsafe Shell[] GetArrayFromPtr(PK.SHELL_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Shell[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Shell)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Shell[] GetArrayFromArrayPtr(PK.SHELL.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.SHELL.array_t GetArrayPtrFromArray(Shell[] array)
		{
			PK.SHELL_t* ptr = GetPtrFromArray(array);
			return new PK.SHELL.array_t(ptr, array.Length);
		}
	}
}
