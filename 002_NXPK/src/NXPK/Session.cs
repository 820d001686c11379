/*
 * Wraps a SESSION_t tag directly on PKObject. Implicit operators convert between tag and wrapper,
 * mapping the null tag and null onto each other. GetArrayFromPtr copies a native SESSION_t buffer
 * into a managed array and, if isFree is set, frees that buffer afterwards.
 */
using PK;
namespace NXPK
{
	public class Session : PKObject
	{
		#region Constructor & Else.
        
        protected internal Session(int session) : base(session) {}

        public static implicit operator Session(SESSION_t psEntity)
        {
            // SESSION_t.@null becomes null. The reverse operator returns SESSION_t.@null for null.
            return psEntity != SESSION_t.@null ? new Session(psEntity) : null;
        }
        public static implicit operator SESSION_t(Session entity)
        {
            return entity != null ? new SESSION_t(entity.Tag) : SESSION_t.@null;
        }

        public static unsafe Session[] GetArrayFromPtr(SESSION_t* ptr, int length, bool isFree = false)
        {
            var array = new Session[length];
            for (int i = 0; i < length; i++) array[i] = (Session)ptr[i];
            // The free happens only after the loop has wrapped every element. A failing free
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
