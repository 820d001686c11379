/*
 * Wraps the native offset-surface handle OFFSET_t in the managed Offset class, offering only
 * conversions. Single handles map to and from wrappers, with @null standing for null. Buffers of
 * handles are copied into Offset arrays and can be freed afterwards.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// Generic class for offsetting surfaces
    /// 一种用于设定偏移面的通用类
    /// Surface的子类
    /// </summary>
    // 源码注释: class : surface: offset
    public class Offset : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="offsetsurface">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Offset(int offsetsurface) : base(offsetsurface) { }

        #region 从psEntity创建一个entity

        public static implicit operator Offset(OFFSET_t psEntity)
        {
            return psEntity != OFFSET_t.@null ? new Offset(psEntity) : null;
        }

        #endregion


        #region 将entity转换成psEntity

        public static implicit operator OFFSET_t(Offset entity)
        {
            return entity != null ? new OFFSET_t(entity.Tag) : OFFSET_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Offset[] GetArrayFromPtr(OFFSET_t* ptr, int length, bool isFree = false)
        {
            Offset[] entityArray = new Offset[length];
            // Each handle passes through the implicit operator above, so an @null entry leaves a
            // null slot in the array.
            for (int i = 0; i < length; i++)
                entityArray[i] = (Offset)ptr[i];
            if (isFree)
            {
                ERROR.code_t code = MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Offset[] GetArrayFromArrayPtr(OFFSET.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe OFFSET.array_t GetArrayPtrFromArray(Offset[] array)
        {
            // The pointer comes from the inherited GetPtrFromArray and is paired with array.Length
            // as the count.
            OFFSET_t* ptr = Offset.GetPtrFromArray(array);
            return new OFFSET.array_t(ptr, array.Length);
        }

        #endregion
    }
}
