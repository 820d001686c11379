/*
 * Holds a sphere handle in a single int field laid out sequentially, so native calls see a plain
 * int. Implicit operators convert it to and from int, and widen it to SURF_t, GEOM_t and ENTITY_t
 * carrying the identical number.
 */
using System.Runtime.InteropServices;
using NXOpen;

namespace PK
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SPHERE_t
    {
        int value;
        public int Value { get => value; set => this.value = value; }
        public SPHERE_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(SPHERE_t operand)
        {
            return operand.value;
        }

        public static implicit operator SPHERE_t(int operand)
        {
            return new SPHERE_t(operand);
        }

        /// <summary>
        /// Each widening keeps the value as is, so a SPHERE_t of 5 yields a SURF_t, GEOM_t or
        /// ENTITY_t of 5.
        /// </summary>
        public static implicit operator SURF_t(SPHERE_t operand)
        {
            return new SURF_t(operand.value);
        }

        public static implicit operator GEOM_t(SPHERE_t operand)
        {
            return new GEOM_t(operand.value);
        }

        public static implicit operator ENTITY_t(SPHERE_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Default instance, its field left at 0.
        /// </summary>
        public static readonly SPHERE_t @null = new SPHERE_t();
    }
}
