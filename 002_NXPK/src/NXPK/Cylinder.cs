/*
 * Wraps the native cylinder handle PK.CYL_t as the managed Cylinder. Ask reads its standard form
 * into a CylinderSf, Create builds a new cylinder from one, and MakeSolidBody turns it into a
 * solid body over an interval. The mapping is the cone's without a semi-angle: basis_set location,
 * axis and ref_direction become Point, Normal and ReferenceDirection, and radius becomes Radius.
 * Conversions send @null to null and back, and the array helpers copy native handle buffers,
 * optionally freeing them.
 */
namespace NXPK
{
    /// <summary>
    /// 定义几何缸
    /// </summary>
    public class Cylinder : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="cylinder">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Cylinder(int cylinder) : base(cylinder) { }

        /// <summary>
        /// 返回Sf表示的缸
        /// </summary>
        /// <returns></returns>
        public unsafe CylinderSf Ask()
        {
            PK.CYL_sf_t cylinderSf;
            // A failure of CYL.ask goes to TryCreate before the struct's fields are copied into
            // the new CylinderSf.
            PKException.TryCreate(PK.CYL.ask(this, &cylinderSf));
            var s = new CylinderSf();
            s.Point = cylinderSf.basis_set.location;
            s.Normal = cylinderSf.basis_set.axis;
            s.ReferenceDirection = cylinderSf.basis_set.ref_direction;
            s.Radius = cylinderSf.radius;
            return s;
        }


        /// <summary>
        /// 基于该柱体面和给定的区间创建一个Solid Body
        /// </summary>
        /// <param name="min">Start interval</param>
        /// <param name="max">End interval</param>
        /// <returns>An Solid Body</returns>
        public unsafe Body MakeSolidBody(double min, double max)
        {
            // The two bounds are packed into one INTERVAL_t. For min 0 and max 5, the native call
            // receives the interval 0 to 5.
            PK.INTERVAL_t r = new PK.INTERVAL_t(min, max);
            PK.BODY_t body;
            PKException.TryCreate(PK.CYL.make_solid_body(this, r, &body));
            return body;
        }

        #region 从psEntity创建一个entity

        public static unsafe Cylinder Create(CylinderSf cylinderSf)
        {
            // A default-constructed CYL_sf_t starts zeroed, and then exactly the four fields that
            // Ask reads are set from the argument.
            PK.CYL_sf_t cylinderSf1 = new PK.CYL_sf_t();
            cylinderSf1.basis_set.location = cylinderSf.Point;
            cylinderSf1.basis_set.axis = cylinderSf.Normal;
            cylinderSf1.basis_set.ref_direction = cylinderSf.ReferenceDirection;
            cylinderSf1.radius = cylinderSf.Radius;
            PK.CYL_t cyl;
            PKException.TryCreate(PK.CYL.create(&cylinderSf1, &cyl));
            return cyl;
        }

        /// <summary>
        /// 从psEntity创建实体
        /// </summary>
        public static implicit operator Cylinder(PK.CYL_t psEntity)
        {
            return psEntity != PK.CYL_t.@null ? new Cylinder(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator PK.CYL_t(Cylinder entity)
        {
            return entity != null ? new PK.CYL_t(entity.Tag) : PK.CYL_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Cylinder[] GetArrayFromPtr(PK.CYL_t* ptr, int length, bool isFree = false)
        {
            Cylinder[] entityArray = new Cylinder[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Cylinder)ptr[i];
            // The buffer is released after the loop, so each handle is read before the memory is
            // returned.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Cylinder[] GetArrayFromArrayPtr(PK.CYL.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.CYL.array_t GetArrayPtrFromArray(Cylinder[] array)
        {
            var ptr = Cylinder.GetPtrFromArray(array);
            return new PK.CYL.array_t(ptr, array.Length);
        }

        #endregion
    }
}
