/*
 * Wraps a MARK_t tag directly on PKObject, outside Entity. The implicit operators map the null tag
 * and null onto each other. GetArrayFromPtr copies a native MARK_t buffer into a managed array,
 * and it frees that buffer afterwards only if isFree is set.
 */
using PK;
namespace NXPK
{
	public class Mark: PKObject
	{
		#region Constructor & Else.
        
		protected internal Mark(int mark) : base(mark) {}

        public static implicit operator Mark(MARK_t psEntity)
        {
            // MARK_t.@null converts to null rather than to a wrapper.
            return psEntity != MARK_t.@null ? new Mark(psEntity) : null;
        }
        public static implicit operator MARK_t(Mark entity)
        {
            return entity != null ? new MARK_t(entity.Tag) : MARK_t.@null;
        }

        public static unsafe Mark[] GetArrayFromPtr(MARK_t* ptr, int length, bool isFree = false)
        {
            var array = new Mark[length];
            for (int i = 0; i < length; i++) array[i] = (Mark)ptr[i];
            // The buffer is freed only after every element is wrapped. A free error throws through
            // TryCreate.
            if (isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
    

        #endregion
	}
}
