/*
 * Wraps a BB_t tag directly on PKObject, outside the Entity hierarchy, so none of the Entity
 * queries apply to it. The implicit operators map the null tag to null and back. GetArrayFromPtr
 * copies a native BB_t buffer into a managed array and, if asked, frees the buffer afterwards.
 */
using PK;
namespace NXPK
{
	public class BulletinBoard : PKObject
	{
        #region Constructor & Else.
        
        protected internal BulletinBoard(int bulletinboard) : base(bulletinboard) {}

        public static implicit operator BulletinBoard(BB_t psEntity)
        {
            // BB_t.@null becomes null, and the reverse operator turns null back into BB_t.@null.
            return psEntity != BB_t.@null ? new BulletinBoard(psEntity) : null;
        }
        public static implicit operator BB_t(BulletinBoard entity)
        {
            return entity != null ? new BB_t(entity.Tag) : BB_t.@null;
        }
        
        public static unsafe BulletinBoard[] GetArrayFromPtr(BB_t* ptr, int length, bool isFree = false)
        {
            var array = new BulletinBoard[length];
            for (int i = 0; i < length; i++) array[i] = (BulletinBoard)ptr[i];
            // The order matters: the elements are read first and the buffer is freed second. A
            // free failure throws through TryCreate.
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }

        #endregion
	}
}
