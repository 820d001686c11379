/*
 * Wraps an ATTDEF_t tag as a managed Entity. Two implicit operators convert between the tag and
 * the wrapper, with the null tag and C# null standing in for each other. The array helpers turn a
 * native buffer of tags, or an ATTDEF.array_t struct, into a managed Attdef array and can free
 * that buffer afterwards. GetArrayPtrFromArray packs a managed array back into an ATTDEF.array_t.
 */
using PK;
namespace NXPK
{
	public partial class Attdef : Entity
	{
        #region Constructor & Else.
        
        protected internal Attdef(int attdef) : base(attdef) {}

        public static implicit operator Attdef(ATTDEF_t psEntity)
        {
            // A null tag yields null instead of a wrapper, so callers can test for null. The
            // reverse operator maps null back to ATTDEF_t.@null.
            return psEntity != ATTDEF_t.@null ? new Attdef(psEntity) : null;
        }
        public static implicit operator ATTDEF_t(Attdef entity)
        {
            return entity != null ? new ATTDEF_t(entity.Tag) : ATTDEF_t.@null;
        }
        
        public static unsafe Attdef[] GetArrayFromPtr(ATTDEF_t* ptr, int length, bool isFree = false)
        {
            var array = new Attdef[length];
            for (int i = 0; i < length; i++) array[i] = (Attdef)ptr[i];
            // The buffer is freed only after the loop has read every element. A failed free throws
            // through TryCreate, so the array that was built is not returned.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Attdef[] GetArrayFromArrayPtr(ATTDEF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe ATTDEF.array_t GetArrayPtrFromArray(Attdef[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new ATTDEF.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
