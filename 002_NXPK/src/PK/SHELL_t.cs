/*
 * Wraps a shell handle in one int field with sequential layout, so it can stand in wherever a
 * plain int is marshalled. Implicit conversions carry the same number to and from int, and up to
 * TOPOL_t and ENTITY_t.
 */
using System.Runtime.InteropServices;
using NXOpen;

namespace PK
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SHELL_t
    {
        int value;
        public int Value { get => value; set => this.value = value; }

        public SHELL_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(SHELL_t operand)
        {
            return operand.value;
        }

        /// <summary>
        /// Any int is taken unchanged, so 7 becomes a SHELL_t holding 7.
        /// </summary>
        public static implicit operator SHELL_t(int operand)
        {
            return new SHELL_t(operand);
        }

        public static implicit operator TOPOL_t(SHELL_t operand)
        {
            return new TOPOL_t(operand.value);
        }

        public static implicit operator ENTITY_t(SHELL_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Default instance, with its field at 0.
        /// </summary>
        public static readonly SHELL_t @null = new SHELL_t();
    }
}
