using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
#pragma warning disable 1591

namespace PK
{
    /// <summary>
    /// Represents a PK curve object pointer type
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct CURVE_t
    {
        private int value;
        /// <summary>
        /// Value stored in structure
        /// </summary>
        public int Value { get { return value;} set { this.value = value; }}
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="value"></param>
        public CURVE_t(int value){ this.value = value; }
        /// <summary>
        /// Conversion to integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator int(CURVE_t operand){ return operand.value; }
        /// <summary>
        /// Conversion from integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator CURVE_t(int operand){ return new CURVE_t(operand); }
        /// <summary>
        /// Null object
        /// </summary>
        public static readonly CURVE_t @null = new CURVE_t();
        /// <summary>
        /// conversion to supertype GEOM_t
        /// </summary>
        public static implicit operator GEOM_t(CURVE_t operand)  { return new GEOM_t(operand.value); }
        /// <summary>
        /// conversion to supertype ENTITY_t
        /// </summary>
        public static implicit operator ENTITY_t(CURVE_t operand)  { return new ENTITY_t(operand.value); }
        /// <summary>
        /// conversion to subtype CIRCLE_t
        /// </summary>
        public static implicit operator CIRCLE_t(CURVE_t operand) { return new CIRCLE_t(operand.value); }
        /// <summary>
        /// conversion to subtype ELLIPSE_t
        /// </summary>
        public static implicit operator ELLIPSE_t(CURVE_t operand) { return new ELLIPSE_t(operand.value); }
        /// <summary>
        /// conversion to subtype LINE_t
        /// </summary>
        public static implicit operator LINE_t(CURVE_t operand) { return new LINE_t(operand.value); }
        /// <summary>
        /// conversion to subtype TRCURVE_t
        /// </summary>
        public static implicit operator TRCURVE_t(CURVE_t operand) { return new TRCURVE_t(operand.value); }
        /// <summary>
        /// conversion to subtype BCURVE_t
        /// </summary>
        public static implicit operator BCURVE_t(CURVE_t operand) { return new BCURVE_t(operand.value); }
        /// <summary>
        /// conversion to subtype SPCURVE_t
        /// </summary>
        public static implicit operator SPCURVE_t(CURVE_t operand) { return new SPCURVE_t(operand.value); }
        /// <summary>
        /// conversion to subtype FCURVE_t
        /// </summary>
        public static implicit operator FCURVE_t(CURVE_t operand) { return new FCURVE_t(operand.value); }
        /// <summary>
        /// conversion to subtype ICURVE_t
        /// </summary>
        public static implicit operator ICURVE_t(CURVE_t operand) { return new ICURVE_t(operand.value); }
        /// <summary>
        /// conversion to subtype CPCURVE_t
        /// </summary>
        public static implicit operator CPCURVE_t(CURVE_t operand) { return new CPCURVE_t(operand.value); }
    }
}
