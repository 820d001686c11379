using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
#pragma warning disable 1591

namespace PK
{
    /// <summary>
    /// Represents a PK cylindrical surface object pointer type
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct CYL_t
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
        public CYL_t(int value){ this.value = value; }
        /// <summary>
        /// Conversion to integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator int(CYL_t operand){ return operand.value; }
        /// <summary>
        /// Conversion from integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator CYL_t(int operand){ return new CYL_t(operand); }
        /// <summary>
        /// Null object
        /// </summary>
        public static readonly CYL_t @null = new CYL_t();
        /// <summary>
        /// conversion to supertype SURF_t
        /// </summary>
        public static implicit operator SURF_t(CYL_t operand)  { return new SURF_t(operand.value); }
        /// <summary>
        /// conversion to supertype GEOM_t
        /// </summary>
        public static implicit operator GEOM_t(CYL_t operand)  { return new GEOM_t(operand.value); }
        /// <summary>
        /// conversion to supertype ENTITY_t
        /// </summary>
        public static implicit operator ENTITY_t(CYL_t operand)  { return new ENTITY_t(operand.value); }
    }
}
