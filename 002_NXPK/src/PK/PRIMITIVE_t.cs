/*
 * Wraps an int in a PRIMITIVE_t struct that converts implicitly to and from int.
 */
namespace PK
{
	public struct PRIMITIVE_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public PRIMITIVE_t(int value) =>  this.value = value;

		public static implicit operator int(PRIMITIVE_t operand) => operand.value ;
		public static implicit operator PRIMITIVE_t (int operand) => new PRIMITIVE_t(operand);
		/// <summary>
		/// Holds 0, as default(PRIMITIVE_t) does.
		/// </summary>
		public static readonly PRIMITIVE_t @null = new PRIMITIVE_t(0);
	}
}
