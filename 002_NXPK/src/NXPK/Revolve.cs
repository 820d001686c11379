/*
 * Wraps the native spun surface PK.SPUN_t as Revolve and maps its standard form to and from
 * RevolveSf. Unlike the basis-set surfaces, this form holds a curve handle and an axis. curve
 * becomes Curve, axis.location becomes Point and axis.axis becomes Normal, and there is no
 * reference direction. Create reverses that mapping before calling SPUN.create, and the remaining
 * members convert single handles and handle buffers.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// 旋转面类
    /// </summary>
    public class Revolve : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="spun">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Revolve(int spun) : base(spun) { }

        /// <summary>
        /// 返回Sf表示的Revolve
        /// </summary>
        /// <returns></returns>
        public unsafe RevolveSf Ask()
        {
            SPUN_sf_t revolveSf;
            PKException.TryCreate(SPUN.ask(this, &revolveSf));
            RevolveSf s = new RevolveSf();
            // Curve, Point and Normal are the only three fields that Ask fills.
            s.Curve = revolveSf.curve;
            s.Point = revolveSf.axis.location;
            s.Normal = revolveSf.axis.axis;
            return s;
        }

        #region 从psEntity创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建Revolve
        /// </summary>
        /// <param name="revolveSf">Revolve定义(集合Sf)</param>
        /// <returns>Revolve</returns>
        public static unsafe Revolve Create(RevolveSf revolveSf)
        {

            // Starting from a default SPUN_sf_t leaves any field not set below zeroed. The three
            // assignments mirror Ask field for field.
            SPUN_sf_t revolveSf1 = new SPUN_sf_t();
            revolveSf1.curve = revolveSf.Curve;
            revolveSf1.axis.location = revolveSf.Point;
            revolveSf1.axis.axis = revolveSf.Normal;
            SPUN_t revolve;
            PKException.TryCreate(SPUN.create(&revolveSf1, &revolve));
            return revolve;
        }

        /// <summary>
        /// 从psEntity创建实体
        /// </summary>
        public static implicit operator Revolve(SPUN_t psEntity)
        {
            return psEntity != SPUN_t.@null ? new Revolve(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator SPUN_t(Revolve entity)
        {
            return entity != null ? new SPUN_t(entity.Tag) : SPUN_t.@null;

        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Revolve[] GetArrayFromPtr(SPUN_t* ptr, int length, bool isFree = false)
        {
            Revolve[] entityArray = new Revolve[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Revolve)ptr[i];
            // The native buffer is released only when isFree is true, and only after all handles
            // are copied into the array.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Revolve[] GetArrayFromArrayPtr(PK.SPUN.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.SPUN.array_t GetArrayPtrFromArray(Revolve[] array)
        {
            SPUN_t* ptr = Revolve.GetPtrFromArray(array);
            return new PK.SPUN.array_t(ptr, array.Length);
        }

        #endregion

    }
}
