/*
 * Base wrapper for native surface handles. It answers which faces lie on a surface and which part
 * owns it. Its implicit conversion from SURF_t asks the native class of each handle and returns
 * the matching subclass, or a plain Surface for any class it does not list. Because
 * GetArrayFromPtr converts through that operator, a surface buffer yields an array whose elements
 * already carry their specific types, at the cost of one class query per element.
 */
using PK;

namespace NXPK
{
    /// <summary>
    /// 面
    /// </summary>
    public class Surface : Geom
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="surface">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Surface(int surface) : base(surface) { }

        /// <summary>
        /// Faces contained in surface
        /// 查询 面所包含的面
        /// </summary>
        public unsafe Face[] Faces
        {
            get
            {
                int nFaces;
                FACE_t* psFaces;
                // this becomes a SURF_t through the operator below. GetArrayFromPtr frees the face
                // buffer after copying.
                ERROR.code_t code = SURF.ask_faces(this, &nFaces, &psFaces);
                PKException.TryCreate(code);
                return Face.GetArrayFromPtr(psFaces, nFaces, true);
            }
        }

        /// <summary>
        /// Returns the owner of this Surface
        /// 返回给该面的拥有者
        /// </summary>
        public unsafe Part Part
        {
            get
            {
                PART_t psPart;
                // The part is queried on every read, and the PART_t is converted to Part
                // implicitly on return.
                ERROR.code_t error = SURF.ask_part(this, &psPart);
                PKException.TryCreate(error);
                return psPart;
            }
        }

        #region 将PK.Entity对象转换成NXPKEntity

        /// <summary>
        /// return类型as NXPKSurface
        /// </summary>
        public static unsafe implicit operator Surface(SURF_t psEntity)
        {
            // The null check comes before ask_class, so the null handle is never passed to the
            // native class query.
            if (psEntity == PK.SURF_t.@null)
                return null;
            CLASS_t psClassValue;
            PKException.TryCreate(ENTITY.ask_class(psEntity, &psClassValue));

            // For example, a handle whose class is PK.CLASS_t.cyl comes back as a Cylinder, so
            // callers can test the result with is Cylinder. A class missing from this list still
            // succeeds as a base Surface.
            switch (psClassValue)
            {
                case PK.CLASS_t.plane:
                    return new Plane(psEntity);
                case PK.CLASS_t.cyl:
                    return new Cylinder(psEntity);
                case PK.CLASS_t.cone:
                    return new Cone(psEntity);
                case PK.CLASS_t.sphere:
                    return new Sphere(psEntity);
                case PK.CLASS_t.torus:
                    return new Torus(psEntity);
                case PK.CLASS_t.bsurf:
                    return new BSurface(psEntity);
                case PK.CLASS_t.blendsf:
                    return new Blend(psEntity);
                case PK.CLASS_t.offset:
                    return new Offset(psEntity);
                case PK.CLASS_t.swept:
                    return new Swept(psEntity);
                case PK.CLASS_t.spun:
                    return new Revolve(psEntity);
                case PK.CLASS_t.fsurf:
                    return new Foreign(psEntity);
                default:
                    return new Surface(psEntity);
            }


        }

        #endregion

        #region 将entity转换成psEntity

        public static implicit operator SURF_t(Surface entity)
        {
            return entity != null ? new SURF_t(entity.Tag) : SURF_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Surface[] GetArrayFromPtr(SURF_t* ptr, int length, bool isFree = false)
        {
            Surface[] entityArray = new Surface[length];
            // Each element goes through the dispatching operator, so a buffer of n handles costs n
            // ask_class calls.
            for (int i = 0; i < length; i++)
                entityArray[i] = (Surface)ptr[i];
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }

            return entityArray;
        }

        public static unsafe Surface[] GetArrayFromArrayPtr(PK.SURF.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.SURF.array_t GetArrayPtrFromArray(Surface[] array)
        {
            PK.SURF_t* ptr = Surface.GetPtrFromArray(array);
            return new PK.SURF.array_t(ptr, array.Length);
        }

        #endregion

    }
}
