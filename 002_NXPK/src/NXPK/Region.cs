/*
 * Wraps a kernel region handle as a Region. It offers only the conversions to and from PK.REGION_t
 * and helpers that copy a kernel buffer into a Region array, freeing the buffer when asked.
 */
namespace NXPK
{
	public class Region : Topol
	{
		protected internal Region(int region) : 
				base(region)
		{
		}
		public static implicit operator Region(PK.REGION_t psEntity)
		{
			return psEntity != PK.REGION_t.@null ? new Region(psEntity) : null;
		}

		public static implicit operator PK.REGION_t(Region entity)
		{
			return entity != null ? new PK.REGION_t(entity.Tag) : PK.REGION_t.@null;
		}

		/// <summary>
		/// A length of 0 yields an empty array. With isFree set, the pointer is still passed to
		/// PK.MEMORY.free.
		/// </summary>
		public static unsafe Region[] GetArrayFromPtr(PK.REGION_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Region[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Region)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Region[] GetArrayFromArrayPtr(PK.REGION.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.REGION.array_t GetArrayPtrFromArray(Region[] array)
		{
			PK.REGION_t* ptr = GetPtrFromArray(array);
			return new PK.REGION.array_t(ptr, array.Length);
		}
	}
}
