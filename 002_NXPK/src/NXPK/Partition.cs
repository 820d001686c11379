/*
 * Wraps a PARTITION_t tag as a PKObject. Entity.Partition returns its results through this
 * wrapper. The implicit operators map the null tag and null to each other. GetArrayFromPtr copies
 * a native PARTITION_t buffer into a managed array, freeing it afterwards on request.
 */
using PK;
namespace NXPK
{
	public class Partition : PKObject
	{
		#region Constructor & Else.
        
        protected internal Partition(int partition) : base(partition) {}

        public static implicit operator Partition(PARTITION_t psEntity)
        {
            // Entity.Partition relies on this operator, so an entity with a null partition tag
            // reports null.
            return psEntity != PARTITION_t.@null ? new Partition(psEntity) : null;
        }
        public static implicit operator PARTITION_t(Partition entity)
        {
            return entity != null ? new PARTITION_t(entity.Tag) : PARTITION_t.@null;
        }

        public static unsafe Partition[] GetArrayFromPtr(PARTITION_t* ptr, int length, bool isFree = false)
        {
            var array = new Partition[length];
            for (int i = 0; i < length; i++) array[i] = (Partition)ptr[i];
            // Freeing waits until the loop has read all elements. A nonzero free code throws.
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
