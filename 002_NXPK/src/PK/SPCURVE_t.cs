/*
 * Wraps a curve handle as one int with sequential layout, giving it the memory shape of a plain
 * int. Implicit conversions pass that number to and from int and widen it to the more general
 * CURVE_t, GEOM_t and ENTITY_t wrappers.
 */
using System.Runtime.InteropServices;
using NXOpen;

namespace PK
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SPCURVE_t
    {
        int value;
        public int Value { get => value; set => this.value = value; }

        public SPCURVE_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(SPCURVE_t operand)
        {
            return operand.value;
        }

        public static implicit operator SPCURVE_t(int operand)
        {
            return new SPCURVE_t(operand);
        }

        /// <summary>
        /// Each widening conversion copies the raw number without change, so an SPCURVE_t holding
        /// 12 becomes a CURVE_t holding 12.
        /// </summary>
        public static implicit operator CURVE_t(SPCURVE_t operand)
        {
            return new CURVE_t(operand.value);
        }

        public static implicit operator GEOM_t(SPCURVE_t operand)
        {
            return new GEOM_t(operand.value);
        }

        public static implicit operator ENTITY_t(SPCURVE_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Default instance; its field is 0.
        /// </summary>
        public static readonly SPCURVE_t @null = new SPCURVE_t();
    }
}
