using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
#pragma warning disable 1591

namespace PK
{
    /// <summary>
    /// Represents a PK delta state number type
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct DELTA_t
    {
        private uint value;
        /// <summary>
        /// Value stored in structure
        /// </summary>
        public uint Value { get { return value;} set { this.value = value; }}
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="value"></param>
        public DELTA_t(uint value){ this.value = value; }
        /// <summary>
        /// Conversion to integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator uint(DELTA_t operand){ return operand.value; }
        /// <summary>
        /// Conversion from integer
        /// </summary>
        /// <param name="operand"></param>
        public static implicit operator DELTA_t(uint operand){ return new DELTA_t(operand); }
        /// <summary>
        /// Null object
        /// </summary>
        public static readonly DELTA_t @null = new DELTA_t();
    }
}
