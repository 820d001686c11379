/*
 * Wraps a TRCURVE_t tag as a Geom subtype. The implicit operators convert both ways, with the null
 * tag and null standing for each other. The static helpers build a managed TrCurve array from a
 * native TRCURVE_t buffer or a TRCURVE.array_t, optionally freeing the buffer. They also pack a
 * managed array back into a TRCURVE.array_t.
 */
using PK;
namespace NXPK
{
	public partial class TrCurve:Geom
	{
		#region Constructor & Else.
        
		protected internal TrCurve(int trcurve) : base(trcurve) {}

        public static implicit operator TrCurve(TRCURVE_t psEntity)
        {
            // TRCURVE_t.@null maps to null, and the reverse operator maps null back to the null
            // tag.
            return psEntity != TRCURVE_t.@null ? new TrCurve(psEntity) : null;
        }
        public static implicit operator TRCURVE_t(TrCurve entity)
        {
            return entity != null ? new TRCURVE_t(entity.Tag) : TRCURVE_t.@null;
        }
        
        public static unsafe TrCurve[] GetArrayFromPtr(TRCURVE_t* ptr, int length, bool isFree = false)
        {
            var array = new TrCurve[length];
            for (int i = 0; i < length; i++) array[i] = (TrCurve)ptr[i];
            // The buffer is released after all length elements are wrapped. A free failure throws
            // through TryCreate.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe TrCurve[] GetArrayFromArrayPtr(TRCURVE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe TRCURVE.array_t GetArrayPtrFromArray(TrCurve[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new TRCURVE.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
