/*
 * Wraps the native torus handle TORUS_t as the managed Torus, converting its standard form to and
 * from TorusSf and building a solid body from it. The form is a basis set plus two radii.
 * location, axis and ref_direction become Point, Normal and ReferenceDirection, and major_radius
 * and minor_radius become MajorRadius and MinorRadius; Create reverses each assignment.
 * Conversions map @null to null in both directions, and the array helpers copy handle buffers,
 * optionally freeing them.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// 环面
    /// </summary>
    public class Torus : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="torus">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Torus(int torus) : base(torus) { }

        /// <summary>
        /// 返回sf表示的环体
        /// </summary>
        public unsafe TorusSf Ask()
        {

            TORUS_sf_t torusSf;
            // The native call fills torusSf, and its error code is checked before the five fields
            // are copied.
            PKException.TryCreate(TORUS.ask(this, &torusSf));
            var s = new TorusSf();
            s.Point = torusSf.basis_set.location;
            s.Normal = torusSf.basis_set.axis;
            s.ReferenceDirection = torusSf.basis_set.ref_direction;
            s.MajorRadius = torusSf.major_radius;
            s.MinorRadius = torusSf.minor_radius;
            return s;
        }

        /// <summary>
        /// 基于该环面生成固体
        /// </summary>
        /// <returns>solid body</returns>
        public unsafe Body MakeSolidBody()
        {
            // No interval is taken. The native call's body handle is converted to Body on return,
            // with @null giving null.
            BODY_t body;
            PKException.TryCreate(TORUS.make_solid_body(this, &body));
            return body;
        }

        #region 从psEntity创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建环面
        /// </summary>
        /// <param name="torusSf">环面定义(集合Sf)</param>
        /// <returns>环面</returns>
        public static unsafe Torus Create(TorusSf torusSf)
        {

            // A default TORUS_sf_t is zeroed, and then the five fields read by Ask are set, so
            // Create(t.Ask()) submits the same definition that t reported.
            TORUS_sf_t torusSf1 = new TORUS_sf_t();
            torusSf1.basis_set.location = torusSf.Point;
            torusSf1.basis_set.axis = torusSf.Normal;
            torusSf1.basis_set.ref_direction = torusSf.ReferenceDirection;
            torusSf1.major_radius = torusSf.MajorRadius;
            torusSf1.minor_radius = torusSf.MinorRadius;
            TORUS_t torus;
            PKException.TryCreate(TORUS.create(&torusSf1, &torus));
            return torus;

        }

        /// <summary>
        /// 从psEntity创建实体
        /// </summary>
        public static implicit operator Torus(TORUS_t psEntity)
        {
            return psEntity != TORUS_t.@null ? new Torus(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator TORUS_t(Torus entity)
        {
            return entity != null ? new TORUS_t(entity.Tag) : TORUS_t.@null;

        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Torus[] GetArrayFromPtr(TORUS_t* ptr, int length, bool isFree = false)
        {
            Torus[] entityArray = new Torus[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Torus)ptr[i];
            // The release comes after the copy loop, so every handle is read first.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Torus[] GetArrayFromArrayPtr(TORUS.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe TORUS.array_t GetArrayPtrFromArray(Torus[] array)
        {
            TORUS_t* ptr = Torus.GetPtrFromArray(array);
            return new TORUS.array_t(ptr, array.Length);
        }

        #endregion
    }
}
