/*
 * Wraps a POINT_t tag as a Geom. Its properties query the kernel for the coordinates, the owning
 * part and the vertex, and each one throws a PKException on a kernel error. CreatepPoint converts
 * a Point3D to a POINT_sf_t, asks the kernel to create a point, and wraps the new tag.
 * MakeMinimumBody builds a body from this point. The implicit operators and array helpers follow
 * the same null-tag and optional-free pattern as the other wrappers.
 */
using PK;

namespace NXPK
{
    public partial class Point:Geom
    {
        #region Properties

        public unsafe Point3D Coordinates
        {
            get
            {
                POINT_sf_t point;
                // Converts this wrapper to POINT_t through its own implicit operator and not
                // through Tag. The returned POINT_sf_t then becomes a Point3D through that class's
                // implicit operator.
                ERROR.code_t errCode = POINT.ask((POINT_t)this, &point);
                PKException.TryCreate(errCode);
                return (Point3D)point;
            }
        }

        public unsafe Part Part
        {
            get
            {
                PART_t part;
                // A null part tag comes back as null through Part's implicit conversion.
                ERROR.code_t errCode = POINT.ask_part((POINT_t)this.Tag, &part);
                PKException.TryCreate(errCode);
                return (Part)part;
            }
            
        }

        public unsafe Vertex Vertex
        {
            get
            {
                // The kernel result is wrapped through Vertex's implicit conversion, so a null
                // vertex tag comes back as null.
                VERTEX_t vertex;
                ERROR.code_t errCode = POINT.ask_vertex((POINT_t)this.Tag, &vertex);
                PKException.TryCreate(errCode);
                return (Vertex)vertex;
            }
            
        }
        #endregion

        #region Constructor & Else.
        
		protected internal Point(int point) : base(point) {}

        public static unsafe Point CreatepPoint(Point3D coords)
        {
            // The implicit Point3D-to-POINT_sf_t operator fills a local struct. Its address is
            // passed to POINT.create, and the created tag comes back through psPoint.
            POINT_sf_t psCoords = coords;
            POINT_t psPoint;
            ERROR.code_t errCode = POINT.create(&psCoords, &psPoint);
            PKException.TryCreate(errCode);
            return (Point)psPoint;
        }

        public unsafe Body MakeMinimumBody()
        {
            BODY_t body;
            // The kernel writes the new body tag into body. On error, TryCreate throws before any
            // wrapper is made.
            ERROR.code_t errCode = POINT.make_minimum_body((POINT_t)Tag, &body);
            PKException.TryCreate(errCode);
            return (Body)body;
        }

        public static implicit operator Point(POINT_t psEntity)
        {
            // Returns null for POINT_t.@null. Other tags get a Point wrapper.
            return psEntity != POINT_t.@null ? new Point(psEntity) : null;
        }
        public static implicit operator POINT_t(Point entity)
        {
            return entity != null ? new POINT_t(entity.Tag) : POINT_t.@null;
        }

        public static unsafe Point[] GetArrayFromPtr(POINT_t* ptr, int length, bool isFree = false)
        {
            var array = new Point[length];
            for (int i = 0; i < length; i++) array[i] = (Point)ptr[i];
            // The buffer is freed only after all elements have been converted. A free failure
            // throws through TryCreate.
            if (isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Point[] GetArrayFromArrayPtr(POINT.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        /// <summary>
        /// The returned struct takes its length from the managed array and its pointer from
        /// GetPtrFromArray.
        /// </summary>
        public static unsafe POINT.array_t GetArrayPtrFromArray(Point[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new POINT.array_t(ptr, array.Length);
        }

        #endregion
    }
}
