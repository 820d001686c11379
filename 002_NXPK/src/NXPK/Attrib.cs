/*
 * Wraps an ATTRIB_t tag as a managed Entity. Implicit operators map tags to wrappers and back, and
 * the null tag and null match each other. The array helpers copy a native tag buffer, or an
 * ATTRIB.array_t, into a managed Attrib array, freeing it on request. GetArrayPtrFromArray builds
 * an ATTRIB.array_t from a managed array.
 */
using PK;
namespace NXPK
{
	public partial class Attrib : Entity
	{
        #region Constructor & Else.
        
        protected internal Attrib(int attrib) : base(attrib) {}

        public static implicit operator Attrib(ATTRIB_t psEntity)
        {
            // Returns null for ATTRIB_t.@null, so a missing attribute reads as a null reference
            // and never as a wrapper around the null tag.
            return psEntity != ATTRIB_t.@null ? new Attrib(psEntity) : null;
        }
        public static implicit operator ATTRIB_t(Attrib entity)
        {
            return entity != null ? new ATTRIB_t(entity.Tag) : ATTRIB_t.@null;
        }
        
        public static unsafe Attrib[] GetArrayFromPtr(ATTRIB_t* ptr, int length, bool isFree = false)
        {
            var array = new Attrib[length];
            for (int i = 0; i < length; i++) array[i] = (Attrib)ptr[i];
            // Freeing comes after the copy loop because the loop still dereferences ptr. A nonzero
            // free code throws, and the copied array is then discarded.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Attrib[] GetArrayFromArrayPtr(ATTRIB.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe ATTRIB.array_t GetArrayPtrFromArray(Attrib[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new ATTRIB.array_t(ptr, array.Length);
        }
        
        #endregion
    }
}
