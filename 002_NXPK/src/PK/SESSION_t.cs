/*
 * Wraps a session handle in a single int field with sequential layout, so it marshals like a plain
 * int. It converts implicitly to and from int, and widens to ENTITY_t by copying the same number.
 */
using System.Runtime.InteropServices;
using NXOpen;

namespace PK
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SESSION_t
    {
        int value;
        public int Value { get => value; set => this.value = value; }

        public SESSION_t(int value)
        { 
            this.value = value;
        }

        public static implicit operator int(SESSION_t operand)
        {
            return operand.value;
        }

        public static implicit operator SESSION_t(int operand)
        {
            return new SESSION_t(operand);
        }

        public static implicit operator ENTITY_t(SESSION_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Default-constructed instance whose field holds 0.
        /// </summary>
        public static readonly SESSION_t @null = new SESSION_t();
    }
}
