/*
 * Wraps a GROUP_t tag as an Entity. Implicit operators map tags to wrappers and back, and the null
 * tag and null match. GetArrayFromPtr is what Entity.OwningGroups uses to wrap, and then free, the
 * kernel's group buffer. The array_t helpers convert to and from GROUP.array_t.
 */
using PK;
namespace NXPK
{
	public partial class Group : Entity
	{
        #region Constructor & Else.
        
        protected internal Group(int group) : base(group) {}

        public static implicit operator Group(GROUP_t psEntity)
        {
            // Returns null for the null tag. That keeps Group results from kernel calls
            // null-testable.
            return psEntity != GROUP_t.@null ? new Group(psEntity) : null;
        }
        public static implicit operator GROUP_t(Group entity)
        {
            return entity != null ? new GROUP_t(entity.Tag) : GROUP_t.@null;
        }
        
        public static unsafe Group[] GetArrayFromPtr(GROUP_t* ptr, int length, bool isFree = false)
        {
            var array = new Group[length];
            for (int i = 0; i < length; i++) array[i] = (Group)ptr[i];
            // Entity.OwningGroups passes true here, so this block releases the buffer the kernel
            // returned from that query.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Group[] GetArrayFromArrayPtr(GROUP.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        public static unsafe GROUP.array_t GetArrayPtrFromArray(Group[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new GROUP.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
