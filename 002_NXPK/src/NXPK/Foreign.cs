/*
 * Gives the native foreign-surface handle PK.FSURF_t a managed Foreign wrapper with no queries of
 * its own. Two implicit operators map single handles in both directions. The array helpers copy
 * native handle buffers into Foreign arrays or pack a Foreign array into a PK.FSURF.array_t.
 */
namespace NXPK
{
    /// <summary>
    /// Generic class for claiming another application procedural surfaces
    /// 一种用于声明另一个应用程序过程面的通用类
    /// </summary>
    // 源码注释: class : surface : fsurf
    public class Foreign : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="fsurface">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Foreign(int fsurface) : base(fsurface) { }

        #region 从psEntity创建一个entity

        public static implicit operator Foreign(PK.FSURF_t psEntity)
        {
            // No class check is made here, and any non-null handle is wrapped as Foreign.
            // Surface's conversion, by contrast, asks the class first.
            return psEntity != PK.FSURF_t.@null ? new Foreign(psEntity) : null;
        }

        #endregion


        #region 将entity转换成psEntity

        public static implicit operator PK.FSURF_t(Foreign entity)
        {
            return entity != null ? new PK.FSURF_t(entity.Tag) : PK.FSURF_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Foreign[] GetArrayFromPtr(PK.FSURF_t* ptr, int length, bool isFree = false)
        {
            Foreign[] entityArray = new Foreign[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Foreign)ptr[i];
            // isFree defaults to false, so a caller that wants the buffer released must pass true.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Foreign[] GetArrayFromArrayPtr(PK.FSURF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.FSURF.array_t GetArrayPtrFromArray(Foreign[] array)
        {
            PK.FSURF_t* ptr = Foreign.GetPtrFromArray(array);
            return new PK.FSURF.array_t(ptr, array.Length);
        }

        #endregion
    }
}
