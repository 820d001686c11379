/*
 * Wraps an ICURVE_t tag as a Curve subtype. The implicit operators convert between tag and
 * wrapper, and the null tag and null stand for each other. The static helpers wrap a native
 * ICURVE_t buffer, or an ICURVE.array_t, as a managed ICurve array, freeing it on request.
 * GetArrayPtrFromArray builds the array_t from a managed array.
 */
using PK;
namespace NXPK
{
	public partial class ICurve:Curve
	{
        #region Constructor & Else.
        
		protected internal ICurve(int icurve) : base(icurve) {}

        public static implicit operator ICurve(ICURVE_t psEntity)
        {
            // ICURVE_t.@null maps to null, and the opposite operator maps null back to the null
            // tag.
            return psEntity != ICURVE_t.@null ? new ICurve(psEntity) : null;
        }
        public static implicit operator ICURVE_t(ICurve entity)
        {
            return entity != null ? new ICURVE_t(entity.Tag) : ICURVE_t.@null;
        }
        
        public static unsafe ICurve[] GetArrayFromPtr(ICURVE_t* ptr, int length, bool isFree = false)
        {
            var array = new ICurve[length];
            for (int i = 0; i < length; i++) array[i] = (ICurve)ptr[i];
            // The buffer is released only after all length elements are wrapped. A free failure
            // throws, and the array is not returned.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe ICurve[] GetArrayFromArrayPtr(ICURVE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe ICURVE.array_t GetArrayPtrFromArray(ICurve[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new ICURVE.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
