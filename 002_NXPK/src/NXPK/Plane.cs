/*
 * Defines PlaneSf, the managed form of a plane's point, normal and reference direction, and Plane,
 * the wrapper around the native PK.PLANE_t. Ask copies the native PLANE_sf_t basis set into a
 * PlaneSf, and Create copies one back before calling PK.PLANE.create. A plane can therefore be
 * read, edited as a struct and re-created. StandardForm is a protected shortcut to Ask, and the
 * remaining members convert handles and handle buffers in both directions.
 */
using System;

namespace NXPK
{
    /// <summary>
    /// A value type, so a PlaneSf returned by Ask is a copy. Editing it does not change the plane
    /// until it is passed to Create.
    /// </summary>
    public struct PlaneSf
    {
        /// <summary>
        /// A point on the surface
        /// 面上的一个点
        /// </summary>
        public Point3D Point;
        /// <summary>
        /// Unit normal to the surface
        /// Z向远离绘图平面，用右手螺旋法则
        /// </summary>
        public Vector3D Normal;
        /// <summary>
        /// Unit ref_vector in u=0 plane
        /// </summary>
        public Vector3D ReferenceDirection;

        public override string ToString()
        {
            // Produces three labelled lines separated by CRLF, with no trailing newline. For a
            // Point of (1,2,3), the first line ends with 1,2,3.
            return String.Format("Point                     : {0},{1},{2}\r\n", Point.X, Point.Y, Point.Z) +
                                String.Format("Normal                  : {0},{1},{2}\r\n", Normal.X, Normal.Y, Normal.Z) +
                                String.Format("ReferenceDirection: {0},{1},{2}", ReferenceDirection.X, ReferenceDirection.Y, ReferenceDirection.Z);
        }
    }

    public class Plane : Surface
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="plane">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Plane(int plane) : base(plane) { }

        /// <summary>
        /// A copy of the derived PlaneSf defining field of a geometric entity's predefined parametric form
        /// </summary>
        protected PlaneSf StandardForm { get => Ask(); }

        /// <summary>
        /// 返回Sf表示的平面
        /// </summary>
        /// <returns></returns>
        public unsafe PlaneSf Ask()
        {
            PK.PLANE_sf_t planeSf;
            PKException.TryCreate(PK.PLANE.ask(this, &planeSf));
            PlaneSf s = new PlaneSf();
            s.Point = planeSf.basis_set.location;
            s.Normal = planeSf.basis_set.axis;
            s.ReferenceDirection = planeSf.basis_set.ref_direction;
            return s;
        }

        #region 从psEntity创建一个entity

        /// <summary>
        /// 用给定的定义(集合Sf)创建平面
        /// </summary>
        /// <param name="planeSf">平面定义(集合Sf)</param>
        /// <returns>面</returns>
        public static unsafe Plane Create(PlaneSf planeSf)
        {
            // Only the three basis_set fields are set, and any other field of the default struct
            // stays zeroed.
            PK.PLANE_sf_t planeSf1 = new PK.PLANE_sf_t();
            planeSf1.basis_set.location = planeSf.Point;
            planeSf1.basis_set.axis = planeSf.Normal;
            planeSf1.basis_set.ref_direction = planeSf.ReferenceDirection;
            PK.PLANE_t plane;
            PKException.TryCreate(PK.PLANE.create(&planeSf1, &plane));
            return plane;
        }

        public static implicit operator Plane(PK.PLANE_t psEntity)
        {
            // @null gives null rather than a Plane wrapping the null handle.
            return psEntity != PK.PLANE_t.@null ? new Plane(psEntity) : null;
        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator PK.PLANE_t(Plane entity)
        {
            return entity != null ? new PK.PLANE_t(entity.Tag) : PK.PLANE_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Plane[] GetArrayFromPtr(PK.PLANE_t* ptr, int length, bool isFree = false)
        {
            Plane[] entityArray = new Plane[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Plane)ptr[i];
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Plane[] GetArrayFromArrayPtr(PK.PLANE.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.PLANE.array_t GetArrayPtrFromArray(Plane[] array)
        {
            PK.PLANE_t* ptr = Plane.GetPtrFromArray(array);
            return new PK.PLANE.array_t(ptr, array.Length);
        }
        #endregion
    }
}
