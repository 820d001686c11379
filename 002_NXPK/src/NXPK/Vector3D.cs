/*
 * A mutable three-component vector with plain managed arithmetic (scale, unit, cross, dot,
 * perpendicular test) and kernel-backed tests (equal, parallel, zero, transform). The kernel calls
 * rely on implicit conversions to PK.VECTOR_t and back, which copy X, Y and Z each way.
 */
using System;
namespace NXPK
{
    public class Vector3D
    {
        public Vector3D(params double[] coords)
        {
            // Array.Resize pads missing coordinates with zeros and drops extras. new Vector3D(1,
            // 2) gives (1, 2, 0), and no arguments give (0, 0, 0); the caller's array is left as
            // it was.
            Array.Resize(ref coords, 3);
            X = coords[0];
            Y = coords[1];
            Z = coords[2];
        }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        /// <summary>
        /// Uses a dot-product tolerance of 1e-9 on the unit vectors rather than the kernel test, so
        /// the result does not depend on vector lengths.
        /// </summary>
        public bool IsPerpendicular(Vector3D vector) => Math.Abs(Unitize().Dot(vector.Unitize())) <= 1e-9;

        

        /// <summary>
        /// Returns a new vector and leaves this one unchanged.
        /// </summary>
        public Vector3D Scale(double scale) => new Vector3D(X * scale, Y * scale, Z * scale);

        public Vector3D Unitize()
        {
            // Norms at or below 1e-9 scale by zero, giving (0, 0, 0) instead of dividing by a tiny
            // number; (3, 4, 0) has norm 5 and becomes (0.6, 0.8, 0). A zero vector therefore
            // counts as perpendicular to anything in IsPerpendicular.
            var norm = Math.Sqrt(X * X + Y * Y + Z * Z);
            return Scale(norm <= 1e-9 ? 0 : 1 / norm);
        }
        public Vector3D Cross(Vector3D vector)
        {
            // Right-handed cross product: (1, 0, 0) crossed with (0, 1, 0) gives (0, 0, 1).
            var x = Y * vector.Z - Z * vector.Y;
            var y = Z * vector.X - X * vector.Z;
            var z = X * vector.Y - Y * vector.X;
            return new Vector3D(x, y, z);
        }
        public double Dot(Vector3D vector) => X * vector.X + Y * vector.Y + Z * vector.Z;
        public unsafe bool IsEqual(Vector3D other)
        {
            unsafe
            {
                PK.LOGICAL_t isEqual;
                // this and other convert to PK.VECTOR_t, so a null other throws
                // NullReferenceException in the conversion. The comparison is left to the kernel,
                // not to a fixed 1e-9 as in IsPerpendicular.
                PK.ERROR.code_t err = PK.VECTOR.is_equal(this, other, &isEqual);
                PKException.TryCreate(err);
                return isEqual;
            }
        }
        public unsafe bool IsParallel(Vector3D other)
        {
            unsafe
            {
                PK.LOGICAL_t isParallel;
                PK.ERROR.code_t err = PK.VECTOR.is_parallel(this, other, &isParallel);
                PKException.TryCreate(err);
                return isParallel;
            }
        }
        public unsafe bool IsZero()
        {
            unsafe
            {
                PK.LOGICAL_t isZero;
                PK.ERROR.code_t err = PK.VECTOR.is_zero(this, &isZero);
                PKException.TryCreate(err);
                return isZero;
            }
        }
        public unsafe Vector3D Transform(Transf transf)
        {
            unsafe
            {
                PK.VECTOR_t newVector;
                // The transformed vector comes back as PK.VECTOR_t and is converted into a new
                // Vector3D; the original is untouched.
                PK.ERROR.code_t err = PK.VECTOR.transform(this, transf, &newVector);
                PKException.TryCreate(err);
                return newVector;
            }
        }
        public static unsafe implicit operator Vector3D(PK.VECTOR_t vector)
        {
            unsafe
            {
                // Reads the first three entries of the kernel vector's coord array.
                return new Vector3D(vector.coord[0], vector.coord[1], vector.coord[2]);
            }
        }

        public static implicit operator PK.VECTOR_t(Vector3D vector) => new PK.VECTOR_t(vector.X, vector.Y, vector.Z);
        public static implicit operator PK.VECTOR1_t(Vector3D vector) => new PK.VECTOR1_t(vector.X, vector.Y, vector.Z);
        public static unsafe implicit operator Vector3D(PK.VECTOR1_t vector)
        {
            unsafe
            {
                return new Vector3D(vector.coord[0], vector.coord[1], vector.coord[2]);
            }
        }
    }
}
