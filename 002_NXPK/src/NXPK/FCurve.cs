/*
 * Wraps an FCURVE_t tag as a Curve subtype. Implicit operators convert between tag and wrapper,
 * and the null tag and null map onto each other. The static helpers wrap a native FCURVE_t buffer,
 * or an FCURVE.array_t, into a managed FCurve array and optionally free the buffer.
 * GetArrayPtrFromArray packs a managed array into an FCURVE.array_t.
 */
using PK;
namespace NXPK
{
	public partial class FCurve:Curve
	{
        #region Constructor & Else.
        
		protected internal FCurve(int fcurve) : base(fcurve) {}

        public static implicit operator FCurve(FCURVE_t psEntity)
        {
            // Null tag in, null out. The reverse operator turns a null FCurve into FCURVE_t.@null.
            return psEntity != FCURVE_t.@null ? new FCurve(psEntity) : null;
        }
        public static implicit operator FCURVE_t(FCurve entity)
        {
            return entity != null ? new FCURVE_t(entity.Tag) : FCURVE_t.@null;
        }
        
        public static unsafe FCurve[] GetArrayFromPtr(FCURVE_t* ptr, int length, bool isFree = false)
        {
            var array = new FCurve[length];
            for (int i = 0; i < length; i++) array[i] = (FCurve)ptr[i];
            // The loop finishes reading ptr before MEMORY.free runs. A free error throws and the
            // filled array is lost.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe FCurve[] GetArrayFromArrayPtr(FCURVE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe FCURVE.array_t GetArrayPtrFromArray(FCurve[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new FCURVE.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
