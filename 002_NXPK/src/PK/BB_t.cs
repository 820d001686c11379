/*
 * Wraps an int in a typed struct with implicit conversions both ways with int; unlike ATTRIB_t it
 * has no conversion to ENTITY_t.
 */
namespace PK
{
    public struct BB_t
    {
        private int value;

        public int Value { get { return value; } set { this.value = value; } }

        public BB_t(int value)
        {
            this.value = value;
        }

        /// <summary>
        /// Default-constructed, so it holds 0.
        /// </summary>
        public static readonly BB_t @null = new BB_t();

        public static implicit operator int(BB_t operand)
        {
            return operand.value;
        }

        public static implicit operator BB_t(int operand)
        {
            return new BB_t(operand);
        }

    }
}
