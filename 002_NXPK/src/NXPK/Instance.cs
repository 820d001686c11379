/*
 * Wraps a kernel instance handle as an Instance, with only handle conversions and array helpers.
 * Topol's conversion builds one when the kernel reports the instance class.
 */
namespace NXPK
{
	public class Instance : Topol
	{
		protected internal Instance(int instance) : 
				base(instance)
		{
		}

		public static implicit operator Instance(PK.INSTANCE_t psEntity)
		{
			return psEntity != PK.INSTANCE_t.@null ? new Instance(psEntity) : null;
		}

		public static implicit operator PK.INSTANCE_t(Instance entity)
		{
			return entity != null ? new PK.INSTANCE_t(entity.Tag) : PK.INSTANCE_t.@null;
		}

		/// <summary>
		/// Copies each handle into a wrapper. When isFree is set, it frees the kernel buffer
		/// afterwards and checks that call's error code; a length of 0 gives an empty array.
		/// </summary>
		public static unsafe Instance[] GetArrayFromPtr(PK.INSTANCE_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Instance[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Instance)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Instance[] GetArrayFromArrayPtr(PK.INSTANCE.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.INSTANCE.array_t GetArrayPtrFromArray(Instance[] array)
		{
			PK.INSTANCE_t* ptr = GetPtrFromArray(array);
			return new PK.INSTANCE.array_t(ptr, array.Length);
		}
	}
}
