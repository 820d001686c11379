/*
 * Wraps an int in a PLANE_t struct that converts implicitly to and from int, and to SURF_t, GEOM_t
 * and ENTITY_t with the same number.
 */
namespace PK
{
	public struct PLANE_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public PLANE_t(int value) =>  this.value = value;

		public static implicit operator int(PLANE_t operand) => operand.value ;
		public static implicit operator PLANE_t (int operand) => new PLANE_t(operand);

		public static implicit operator SURF_t(PLANE_t operand) => new SURF_t (operand.value);
		public static implicit operator GEOM_t(PLANE_t operand) => new GEOM_t (operand.value);
		public static implicit operator ENTITY_t(PLANE_t operand) => new ENTITY_t (operand.value);
		/// <summary>
		/// Holds 0, as default(PLANE_t) does.
		/// </summary>
		public static readonly PLANE_t @null = new PLANE_t(0);
	}
}
