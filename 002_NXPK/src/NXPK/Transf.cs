/*
 * Wraps a TRANSF_t tag as an Entity. Implicit operators map tags to wrappers and back, with the
 * null tag and null corresponding. The array helpers wrap a native TRANSF_t buffer, or a
 * TRANSF.array_t, into a managed Transf array and optionally free it. They also build a
 * TRANSF.array_t from a managed array.
 */
using PK;
namespace NXPK
{
	public partial class Transf : Entity
	{
        #region Constructor & Else.
        
        protected internal Transf(int transf) : base(transf) {}

        public static implicit operator Transf(TRANSF_t psEntity)
        {
            // Returns null for TRANSF_t.@null, so a missing transform stays a null reference.
            return psEntity != TRANSF_t.@null ? new Transf(psEntity) : null;
        }
        public static implicit operator TRANSF_t(Transf entity)
        {
            return entity != null ? new TRANSF_t(entity.Tag) : TRANSF_t.@null;
        }
        
        public static unsafe Transf[] GetArrayFromPtr(TRANSF_t* ptr, int length, bool isFree = false)
        {
            var array = new Transf[length];
            for (int i = 0; i < length; i++) array[i] = (Transf)ptr[i];
            // The copy loop must finish before the buffer is freed. A nonzero free code throws
            // through TryCreate.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Transf[] GetArrayFromArrayPtr(TRANSF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe TRANSF.array_t GetArrayPtrFromArray(Transf[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new TRANSF.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
