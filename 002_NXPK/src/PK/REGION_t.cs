/*
 * Wraps an int in a REGION_t struct that converts implicitly to and from int, and to TOPOL_t and
 * ENTITY_t, each built from the same number.
 */
namespace PK
{
	public struct REGION_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public REGION_t(int value) =>  this.value = value;

		public static implicit operator int(REGION_t operand) => operand.value ;
		public static implicit operator REGION_t (int operand) => new REGION_t(operand);

		public static implicit operator TOPOL_t(REGION_t operand) => new TOPOL_t (operand.value);
		public static implicit operator ENTITY_t(REGION_t operand) => new ENTITY_t (operand.value);
		/// <summary>
		/// Holds 0, as default(REGION_t) does.
		/// </summary>
		public static readonly REGION_t @null = new REGION_t(0);
	}
}
