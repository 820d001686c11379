namespace PK
{
    /// <summary>
    /// Wraps a single int so it can be passed as a distinct type yet still convert implicitly to
    /// and from int.
    /// </summary>
    public struct ASSEMBLY_t
    {
        private int value;

        public int Value
        {
            get
            {
                return this.value;
            }
            set
            {
                this.value = value;
            }
        }

        public ASSEMBLY_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(ASSEMBLY_t operand)
        {
            return operand.value;
        }

        public static implicit operator ASSEMBLY_t(int operand)
        {
            return new ASSEMBLY_t(operand);
        }

        /// <summary>
        /// The widening conversions to PART_t, TOPOL_t and ENTITY_t all copy the same int, so an
        /// assembly can go wherever those types are expected.
        /// </summary>
        public static implicit operator PART_t(ASSEMBLY_t operand)
        {
            return new PART_t(operand.value);
        }

        public static implicit operator TOPOL_t(ASSEMBLY_t operand)
        {
            return new TOPOL_t(operand.value);
        }

        public static implicit operator ENTITY_t(ASSEMBLY_t operand)
        {
            return new ENTITY_t(operand.value);
        }

        /// <summary>
        /// Equals default(ASSEMBLY_t), whose value is 0, the same as new ASSEMBLY_t(0).
        /// </summary>
        public static readonly ASSEMBLY_t @null = default(ASSEMBLY_t);
    }
}
