/*
 * Wraps an int in a typed struct that converts implicitly to and from int, and builds an ENTITY_t
 * from the same int, so one number can pass between these handle types.
 */
namespace PK
{
    public struct ATTRIB_t
    {
        private int value;

        public int Value {get {return value;} set {this.value = value;}}

        public ATTRIB_t(int value)
        {
            this.value = value;
        }

        /// <summary>
        /// Default-constructed, so its value is 0.
        /// </summary>
        public static readonly ATTRIB_t @null = new ATTRIB_t();

        public static implicit operator int(ATTRIB_t operand)
        {
            return operand.value;
        }

        public static implicit operator ATTRIB_t(int operand)
        {
            return new ATTRIB_t(operand);
        }

        public static implicit operator ENTITY_t(ATTRIB_t operand)
        {
            return new ENTITY_t(operand.value);
        }
    }
}
