/*
 * APPITEM_t wraps one int handle and converts implicitly to and from int, so callers can pass
 * plain integers with no check.
 */
namespace PK
{
    public struct APPITEM_t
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

        public APPITEM_t(int value)
        {
            this.value = value;
        }

        public static implicit operator int(APPITEM_t operand)
        {
            return operand.value;
        }

        public static implicit operator APPITEM_t(int operand)
        {
            return new APPITEM_t(operand);
        }

        /// <summary>
        /// Equals default, so its integer is 0, as is an unassigned APPITEM_t.
        /// </summary>
        public static readonly APPITEM_t @null = default(APPITEM_t);
    }
}
