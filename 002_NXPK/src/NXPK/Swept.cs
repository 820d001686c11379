/*
 * Wraps the native swept-surface handle SWEPT_t as Swept and maps its standard form to SweptSf,
 * which carries a curve and a direction. Ask copies curve and direction out of SWEPT_sf_t. Create
 * packs them back in with an object initializer before calling SWEPT.create, so a form read from
 * one swept surface can be used to create another. The other members convert single handles and
 * handle buffers with the same @null-to-null rule.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// 表示沿着一条指定路径移动一条曲线所扫出来的面
    /// Surface的子类
    /// </summary>
    public class Swept : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="swept">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Swept(int swept) : base(swept) { }

        /// <summary>
        /// 返回Sf表示的Swept
        /// </summary>
        /// <returns></returns>
        public unsafe SweptSf Ask()
        {
            SWEPT_sf_t sweptSf;
            // SWEPT.ask fills sweptSf, and the code reaches TryCreate before Curve and Drection
            // are copied.
            PKException.TryCreate(SWEPT.ask(this, &sweptSf));
            var s = new SweptSf();
            s.Curve = sweptSf.curve;
            s.Drection = sweptSf.direction;
            return s;
        }

        #region 从sweptSf创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建Swept
        /// </summary>
        /// <param name="sweptSf">Swept定义(集合Sf)</param>
        /// <returns>Swept</returns>
        public static unsafe Swept Create(SweptSf sweptSf)
        {
            // The initializer sets only curve and direction, and any other field of the struct
            // stays at its default.
            var sweptSf1 = new SWEPT_sf_t()
            {
                curve = sweptSf.Curve,
                direction = sweptSf.Drection
            };
            SWEPT_t swept;
            PKException.TryCreate(SWEPT.create(&sweptSf1, &swept));

            return swept;

        }
        #endregion


        #region 从psEntity创建一个entity

        /// <summary>
        /// 从psEntity创建实体
        /// </summary>
        public static implicit operator Swept(SWEPT_t psEntity)
        {
            // Wraps the handle without checking its class; only the @null sentinel is turned into
            // null.
            return psEntity != SWEPT_t.@null ? new Swept(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator SWEPT_t(Swept entity)
        {
            return entity != null ? new SWEPT_t(entity.Tag) : SWEPT_t.@null;

        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Swept[] GetArrayFromPtr(SWEPT_t* ptr, int length, bool isFree = false)
        {
            Swept[] entityArray = new Swept[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Swept)ptr[i];
            if (isFree)
            {
                ERROR.code_t code = MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Swept[] GetArrayFromArrayPtr(SWEPT.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe SWEPT.array_t GetArrayPtrFromArray(Swept[] array)
        {
            SWEPT_t* ptr = Swept.GetPtrFromArray(array);
            return new SWEPT.array_t(ptr, array.Length);
        }

        #endregion

    }
}
