/*
 * Wraps an int in a POINT_t struct that converts implicitly to and from int, and to GEOM_t and
 * ENTITY_t with the same number.
 */
namespace PK
{
	public struct POINT_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public POINT_t(int value) =>  this.value = value;

		public static implicit operator int(POINT_t operand) => operand.value ;
		public static implicit operator POINT_t (int operand) => new POINT_t(operand);

		public static implicit operator GEOM_t(POINT_t operand) => new GEOM_t (operand.value);
		public static implicit operator ENTITY_t(POINT_t operand) => new ENTITY_t (operand.value);
		/// <summary>
		/// Holds 0, as default(POINT_t) does.
		/// </summary>
		public static readonly POINT_t @null = new POINT_t(0);
	}
}
