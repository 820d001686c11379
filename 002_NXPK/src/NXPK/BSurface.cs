/*
 * Converts between the native B-spline surface handle PK.BSURF_t and the managed BSurface, and
 * between native handle buffers and BSurface arrays. It has no geometry queries of its own;
 * Surface's class-dispatching conversion is what produces a BSurface from a generic surface
 * handle.
 */
namespace NXPK
{
    /// <summary>
    /// B-spline surface
    /// </summary>
    // 源码注释: class : surface : bsurface
    public class BSurface : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="bsurface">-1表示充当空对象。其他表示有效的对象</param>
        protected internal BSurface(int bsurface) : base(bsurface) { }

        #region 从psEntity创建一个entity

        public static implicit operator BSurface(PK.BSURF_t psEntity)
        {
            return psEntity != PK.BSURF_t.@null ? new BSurface(psEntity) : null;
        }

        #endregion


        #region 将entity转换成psEntity

        public static implicit operator PK.BSURF_t(BSurface entity)
        {
            // A null wrapper becomes the @null sentinel, so passing null into a PK call yields the
            // native null handle instead of a NullReferenceException.
            return entity != null ? new PK.BSURF_t(entity.Tag) : PK.BSURF_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe BSurface[] GetArrayFromPtr(PK.BSURF_t* ptr, int length, bool isFree = false)
        {
            BSurface[] entityArray = new BSurface[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (BSurface)ptr[i];
            // With isFree true, the native buffer is released after copying and the free code goes
            // to PKException.TryCreate. With length 0 the result is an empty array, but the free
            // still runs.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe BSurface[] GetArrayFromArrayPtr(PK.BSURF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.BSURF.array_t GetArrayPtrFromArray(BSurface[] array)
        {
            PK.BSURF_t* ptr = BSurface.GetPtrFromArray(array);
            return new PK.BSURF.array_t(ptr, array.Length);
        }

        #endregion
    }
}
