/*
 * Adapts Vector3D as a point type that converts implicitly to and from the kernel's POINT_sf_t and
 * VECTOR_t. This lets Point3D values be passed directly to kernel calls such as POINT.create, and
 * lets their results come back as Point3D.
 */
using PK;
namespace NXPK
{
    public class Point3D : Vector3D
    {
        public Point3D(params double[] coords) : base(coords) { }

        public static implicit operator Point3D(POINT_sf_t point)
        {
            return new Point3D(point.position);
        }

        public static implicit operator POINT_sf_t(Point3D point)
        {
            // The Point3D is handed to the POINT_sf_t constructor whole. The VECTOR_t operator
            // below instead copies X, Y and Z one by one.
            return new POINT_sf_t(point);
        }

        public static implicit operator Point3D(VECTOR_t point)
        {
            return new Point3D(point);
        }

        public static implicit operator VECTOR_t(Point3D point)
        {
            return new VECTOR_t(point.X, point.Y, point.Z);
        }
    }
}
