/*
 * Wraps a GEOM_t tag as an Entity, and it is the base of Point and TrCurve. Implicit operators
 * convert both ways, with the null tag and null corresponding. The array helpers build a managed
 * Geom array from a native buffer or a GEOM.array_t, optionally freeing the buffer, and pack a
 * managed array back into a GEOM.array_t.
 */
using PK;
namespace NXPK
{
	public partial class Geom : Entity
	{
        #region Constructor & Else.
        
		protected internal Geom(int geom) : base(geom) {}

        public static implicit operator Geom(GEOM_t psEntity)
        {
            // GEOM_t.@null becomes null, so a missing geometry is a null reference rather than a
            // wrapper.
            return psEntity != GEOM_t.@null ? new Geom(psEntity) : null;
        }
        public static implicit operator GEOM_t(Geom entity)
        {
            return entity != null ? new GEOM_t(entity.Tag) : GEOM_t.@null;
        }
        
        public static unsafe Geom[] GetArrayFromPtr(GEOM_t* ptr, int length, bool isFree = false)
        {
            var array = new Geom[length];
            for (int i = 0; i < length; i++) array[i] = (Geom)ptr[i];
            // The free happens after the copy because the loop reads ptr. A failing free code
            // throws through TryCreate.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Geom[] GetArrayFromArrayPtr(GEOM.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe GEOM.array_t GetArrayPtrFromArray(Geom[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new GEOM.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
