/*
 * Wraps a LINE_t tag as a Curve subtype. Implicit operators convert in both directions and map the
 * null tag to null. The array helpers turn a native LINE_t buffer, or a LINE.array_t, into a
 * managed Line array, optionally freeing the buffer. They also pack a managed Line array into a
 * LINE.array_t.
 */
using PK;
namespace NXPK
{
	public partial class Line:Curve
	{
        #region Constructor & Else.
        
		protected internal Line(int line) : base(line) {}

        public static implicit operator Line(LINE_t psEntity)
        {
            // Null tag gives null. Any other tag gets a new Line wrapper.
            return psEntity != LINE_t.@null ? new Line(psEntity) : null;
        }
        public static implicit operator LINE_t(Line entity)
        {
            return entity != null ? new LINE_t(entity.Tag) : LINE_t.@null;
        }
        
        public static unsafe Line[] GetArrayFromPtr(LINE_t* ptr, int length, bool isFree = false)
        {
            var array = new Line[length];
            for (int i = 0; i < length; i++) array[i] = (Line)ptr[i];
            // Freeing must follow the copy loop, since the loop reads ptr. A nonzero free code
            // throws.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Line[] GetArrayFromArrayPtr(LINE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe LINE.array_t GetArrayPtrFromArray(Line[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new LINE.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
