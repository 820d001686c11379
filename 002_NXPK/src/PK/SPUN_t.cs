/*
 * Stores a handle in one int field with sequential layout, matching a plain int for marshalling.
 * Implicit conversions go to and from int, and widen to SURF_t, GEOM_t and ENTITY_t by passing the
 * same number on.
 */
using System.Runtime.InteropServices;
using NXOpen;

namespace PK
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SPUN_t
    {
        int value;
        public int Value { get => value; set => this.value = value; }
        public SPUN_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(SPUN_t operand)
        {
            return operand.value;
        }

        /// <summary>
        /// Any int is accepted as is, so 3 gives a SPUN_t holding 3.
        /// </summary>
        public static implicit operator SPUN_t(int operand)
        {
            return new SPUN_t(operand);
        }

        public static implicit operator SURF_t(SPUN_t operand)
        {
            return new SURF_t(operand.value);
        }

        public static implicit operator GEOM_t(SPUN_t operand)
        {
            return new GEOM_t(operand.value);
        }

        public static implicit operator ENTITY_t(SPUN_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Default instance, its field at 0.
        /// </summary>
        public static readonly SPUN_t @null = new SPUN_t();
    }
}
