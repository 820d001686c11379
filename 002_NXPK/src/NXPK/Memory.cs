/*
 * Wraps a MEMORY_t tag as a PKObject. The implicit operators convert both ways, with the null tag
 * and null matching. GetArrayFromPtr wraps a native MEMORY_t buffer as a managed array and can
 * free it afterwards through MEMORY.free.
 */
using System;
using PK;
namespace NXPK
{
	public class Memory: PKObject
    {
		#region Constructor & Else.
        
        protected internal Memory(int memory) : base(memory) {}

        public static implicit operator Memory(MEMORY_t psEntity)
        {
            // Returns null for MEMORY_t.@null. The reverse operator returns MEMORY_t.@null for
            // null.
            return psEntity != MEMORY_t.@null ? new Memory(psEntity) : null;
        }
        public static implicit operator MEMORY_t(Memory entity)
        {
            return entity != null ? new MEMORY_t(entity.Tag) : MEMORY_t.@null;
        }

        public static unsafe Memory[] GetArrayFromPtr(MEMORY_t* ptr, int length, bool isFree = false)
        {
            var array = new Memory[length];
            for (int i = 0; i < length; i++) array[i] = (Memory)ptr[i];
            // Release comes after the loop because the loop dereferences ptr. A nonzero free code
            // throws.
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
