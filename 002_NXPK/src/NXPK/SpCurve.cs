/*
 * Wraps an SPCURVE_t tag as a Curve subtype. Implicit operators convert between the tag and the
 * wrapper, and the null tag and null match each other. The static helpers turn a native SPCURVE_t
 * buffer, or an SPCURVE.array_t, into a managed SpCurve array and can free the buffer.
 * GetArrayPtrFromArray packs a managed array into an SPCURVE.array_t.
 */
using PK;
namespace NXPK
{
	public partial class SpCurve:Curve
	{
		#region Constructor & Else.
        
		protected internal SpCurve(int spcurve) : base(spcurve) {}

        public static implicit operator SpCurve(SPCURVE_t psEntity)
        {
            // A null tag gives null. Any other tag gets a new SpCurve wrapper.
            return psEntity != SPCURVE_t.@null ? new SpCurve(psEntity) : null;
        }
        public static implicit operator SPCURVE_t(SpCurve entity)
        {
            return entity != null ? new SPCURVE_t(entity.Tag) : SPCURVE_t.@null;
        }
        
        public static unsafe SpCurve[] GetArrayFromPtr(SPCURVE_t* ptr, int length, bool isFree = false)
        {
            var array = new SpCurve[length];
            for (int i = 0; i < length; i++) array[i] = (SpCurve)ptr[i];
            // MEMORY.free must come after the loop, which still reads ptr. A nonzero code throws
            // and the array is discarded.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe SpCurve[] GetArrayFromArrayPtr(SPCURVE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe SPCURVE.array_t GetArrayPtrFromArray(SpCurve[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new SPCURVE.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
