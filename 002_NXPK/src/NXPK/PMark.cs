/*
 * Wraps a PMARK_t tag directly on PKObject. Implicit operators convert between tag and wrapper,
 * with the null tag and null corresponding. The static helpers turn a native PMARK_t buffer, or a
 * PMARK.array_t, into a managed PMark array and optionally free the buffer. They also pack a
 * managed array back into a PMARK.array_t.
 */
using PK;
namespace NXPK
{
	public partial class PMark:PKObject
	{
		#region Constructor & Else.
        
		protected internal PMark(int pmark) : base(pmark) {}

        public static implicit operator PMark(PMARK_t psEntity)
        {
            // PMARK_t.@null yields null. The reverse operator maps null to the null tag.
            return psEntity != PMARK_t.@null ? new PMark(psEntity) : null;
        }
        public static implicit operator PMARK_t(PMark entity)
        {
            return entity != null ? new PMARK_t(entity.Tag) : PMARK_t.@null;
        }
        
        public static unsafe PMark[] GetArrayFromPtr(PMARK_t* ptr, int length, bool isFree = false)
        {
            var array = new PMark[length];
            for (int i = 0; i < length; i++) array[i] = (PMark)ptr[i];
            // The loop reads every element before the buffer is freed. A free error throws through
            // TryCreate.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe PMark[] GetArrayFromArrayPtr(PMARK.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe PMARK.array_t GetArrayPtrFromArray(PMark[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new PMARK.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
