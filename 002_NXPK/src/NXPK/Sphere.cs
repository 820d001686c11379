/*
 * Wraps the native sphere handle PK.SPHERE_t as the managed Sphere. It reads the standard form
 * into a SphereSf, creates spheres from one, and turns a sphere into a solid body. The mapping
 * takes the basis set's location, axis and ref_direction to Point, Normal and ReferenceDirection,
 * plus radius to Radius, and Create copies those four values back in. Handle conversions send
 * @null to null in both directions, and the array helpers copy handle buffers, freeing them on
 * request.
 */
namespace NXPK
{
    /// <summary>
    /// 球面
    /// </summary>
    public class Sphere : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="sphere">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Sphere(int sphere) : base(sphere) { }

        /// <summary>
        /// 返回Sf表示的球面
        /// </summary>
        /// <returns></returns>
        public unsafe SphereSf Ask()
        {
            PK.SPHERE_sf_t sphere;
            // The native call fills sphere, and its code is passed to TryCreate before any field
            // is read.
            PKException.TryCreate(PK.SPHERE.ask(this, &sphere));
            var s = new SphereSf();
            s.Point = sphere.basis_set.location;
            s.Normal = sphere.basis_set.axis;
            s.ReferenceDirection = sphere.basis_set.ref_direction;
            s.Radius = sphere.radius;
            return s;
        }

        /// <summary>
        /// 基于这个球面创建固体主体
        /// </summary>
        /// <returns>固体</returns>
        public unsafe Body MakeSolidBody()
        {
            // Takes no interval, unlike the cone and cylinder versions. The whole operation is one
            // native call whose result handle is converted to Body.
            PK.BODY_t body;
            PKException.TryCreate(PK.SPHERE.make_solid_body(this, &body));
            return body;
        }

        #region 从psEntity创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建球
        /// </summary>
        /// <param name="sphereSf">球定义(集合Sf)</param>
        /// <returns>球</returns>
        public static unsafe Sphere Create(SphereSf sphereSf)
        {
            // new zeroes the struct, and then the four fields read by Ask are set, so
            // Create(s.Ask()) submits the same definition.
            var sphereSf1 = new PK.SPHERE_sf_t();
            sphereSf1.basis_set.location = sphereSf.Point;
            sphereSf1.basis_set.axis = sphereSf.Normal;
            sphereSf1.basis_set.ref_direction = sphereSf.ReferenceDirection;
            sphereSf1.radius = sphereSf.Radius;
            PK.SPHERE_t sphere;
            PKException.TryCreate(PK.SPHERE.create(&sphereSf1, &sphere));
            return sphere;
        }

        /// <summary>
        /// 从psEntity创建实体
        /// </summary>
        public static implicit operator Sphere(PK.SPHERE_t psEntity)
        {
            return psEntity != PK.SPHERE_t.@null ? new Sphere(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator PK.SPHERE_t(Sphere entity)
        {
            return entity != null ? new PK.SPHERE_t(entity.Tag) : PK.SPHERE_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Sphere[] GetArrayFromPtr(PK.SPHERE_t* ptr, int length, bool isFree = false)
        {
            Sphere[] entityArray = new Sphere[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Sphere)ptr[i];
            // The free happens after the copy loop. A zero length gives an empty array, yet the
            // buffer is still freed when asked.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Sphere[] GetArrayFromArrayPtr(PK.SPHERE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.SPHERE.array_t GetArrayPtrFromArray(Sphere[] array)
        {
            var ptr = Sphere.GetPtrFromArray(array);
            return new PK.SPHERE.array_t(ptr, array.Length);
        }

        #endregion
    }
}
