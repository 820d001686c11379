/*
 * Wraps the native quadric cone PK.CONE_t as the managed Cone, translating its standard form to
 * and from the ConeSf struct and building a solid body over an interval. Ask and Create mirror
 * each other. Ask copies basis_set location, axis and ref_direction, plus radius and semi_angle,
 * out of CONE_sf_t. Create copies the same five values back in, so Create(c.Ask()) submits the
 * same definition that c reported. The conversion and array helpers follow the same null-sentinel
 * and buffer-freeing rules as the other surface wrappers.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// Quadric 锥
    /// </summary>
    public class Cone : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="cone">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Cone(int cone) : base(cone) { }

        /// <summary>
        /// 返回Sf表示的锥
        /// </summary>
        /// <returns></returns>
        public unsafe ConeSf Ask()
        {
            CONE_sf_t coneSf;
            // The native call fills coneSf, and its error code is handed to TryCreate before any
            // field is copied out.
            PKException.TryCreate(CONE.ask(this, &coneSf));
            ConeSf s = new ConeSf();
            s.Point = coneSf.basis_set.location;
            s.Normal = coneSf.basis_set.axis;
            s.ReferenceDirection = coneSf.basis_set.ref_direction;
            s.Radius = coneSf.radius;
            s.SemiAngle = coneSf.semi_angle;
            return s;
        }

        /// <summary>
        /// 基于该锥面用给定的区域创建一个solid body
        /// </summary>
        /// <param name="min">Start interval</param>
        /// <param name="max">End interval</param>
        /// <returns>An solid body</returns>
        public unsafe Body MakeSolidBody(double min, double max)
        {
            // min and max go into a single INTERVAL_t. For example, MakeSolidBody(0, 10) passes
            // the interval 0 to 10 to CONE.make_solid_body.
            INTERVAL_t r = new INTERVAL_t(min, max);
            BODY_t body;
            PKException.TryCreate(CONE.make_solid_body(this, r, &body));
            return body;
        }

        #region 从coneSf创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建锥
        /// </summary>
        /// <param name="coneSf">锥定义(集合Sf)</param>
        /// <returns>锥</returns>
        public static unsafe Cone Create(ConeSf coneSf)
        {
            // Starts from a default CONE_sf_t, so any field not set below stays zeroed.
            CONE_sf_t coneSf1 = new CONE_sf_t();
            coneSf1.basis_set.location = coneSf.Point;
            coneSf1.basis_set.axis = coneSf.Normal;
            coneSf1.basis_set.ref_direction = coneSf.ReferenceDirection;
            coneSf1.radius = coneSf.Radius;
            coneSf1.semi_angle = coneSf.SemiAngle;
            CONE_t cone;
            PKException.TryCreate(CONE.create(&coneSf1, &cone));
            return cone;
        }

        #endregion

        #region 从psEntity创建一个entity

        public static implicit operator Cone(CONE_t psEntity)
        {
            // The @null sentinel yields null rather than a wrapper.
            return psEntity != CONE_t.@null ? new Cone(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator CONE_t(Cone entity)
        {
            return entity != null ? new CONE_t(entity.Tag) : CONE_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Cone[] GetArrayFromPtr(CONE_t* ptr, int length, bool isFree = false)
        {
            Cone[] entityArray = new Cone[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Cone)ptr[i];
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Cone[] GetArrayFromArrayPtr(PK.CONE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.CONE.array_t GetArrayPtrFromArray(Cone[] array)
        {
            PK.CONE_t* ptr = Cone.GetPtrFromArray(array);
            return new PK.CONE.array_t(ptr, array.Length);
        }

        #endregion

    }
}
