/*
 * Wraps one Int32 handle so it converts implicitly to and from Int32, and into PART_t, TOPOL_t and
 * ENTITY_t holding the same number.
 */
using System;
using System.Runtime.InteropServices;

namespace PK
{
    /// <summary>
    /// One Int32 field in sequential layout gives the struct the size of a plain Int32.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct BODY_t
    {
        private Int32 value;

        public Int32 Value
        {
            get { return this.value; }
            set { this.value = value; }
        }

        public BODY_t(Int32 value)
        {
            this.value = value;
        }

        /// <summary>
        /// Default-constructed, so Value is 0.
        /// </summary>
        public static readonly BODY_t @null = new BODY_t();

        public static implicit operator Int32(BODY_t operand)
        {
            return operand.value;
        }

        public static implicit operator BODY_t(Int32 operand)
        {
            return new BODY_t(operand);
        }

        /// <summary>
        /// Copies the number only, with no check on it.
        /// </summary>
        public static implicit operator PART_t(BODY_t operand)
        {
            return new PART_t(operand.value);
        }

        public static implicit operator TOPOL_t(BODY_t operand)
        {
            return new TOPOL_t(operand.value);
        }

        public static implicit operator ENTITY_t(BODY_t operand)
        {
            return new ENTITY_t(operand.value);
        }
    }
}
