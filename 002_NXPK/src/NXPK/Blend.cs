/*
 * Wraps a BLENDSF_t tag as a Surface subtype. Implicit operators convert in both directions and
 * map the null tag and null onto each other. The static helpers build a managed Blend array from a
 * native tag buffer or a BLENDSF.array_t, optionally freeing the buffer. They also pack a managed
 * Blend array back into a BLENDSF.array_t.
 */
using PK;
namespace NXPK
{
	public partial class Blend : Surface
	{
        #region Constructor & Else.
        
		protected internal Blend(int blendsurface) : base(blendsurface) {}

        public static implicit operator Blend(BLENDSF_t psEntity)
        {
            // If this returned a wrapper for the null tag, null checks in calling code would stop
            // working. Keeping the null tag as null preserves them.
            return psEntity != BLENDSF_t.@null ? new Blend(psEntity) : null;
        }
        public static implicit operator BLENDSF_t(Blend entity)
        {
            return entity != null ? new BLENDSF_t(entity.Tag) : BLENDSF_t.@null;
        }
        
        public static unsafe Blend[] GetArrayFromPtr(BLENDSF_t* ptr, int length, bool isFree = false)
        {
            var array = new Blend[length];
            for (int i = 0; i < length; i++) array[i] = (Blend)ptr[i];
            // With isFree the native buffer is released only after all length elements have been
            // wrapped. A free error throws after the array is built.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        /// <summary>
        /// Splits the struct into its array pointer and length and delegates. With isFree, that
        /// struct's buffer is released.
        /// </summary>
        public static unsafe Blend[] GetArrayFromArrayPtr(BLENDSF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe BLENDSF.array_t GetArrayPtrFromArray(Blend[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new BLENDSF.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
