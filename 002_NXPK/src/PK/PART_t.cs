/*
 * Wraps an int in a PART_t struct that converts implicitly to and from int and widens to four
 * other wrapper types, each built from the same number.
 */
namespace PK
{
	public struct PART_t
	{
		private int value;
		/// <summary>
		/// Setting Value changes only this copy, since PART_t is a struct.
		/// </summary>
		public int Value { get => value; set => this.value = value;  }
		public PART_t(int value) =>  this.value = value;

		public static implicit operator int(PART_t operand) => operand.value ;
		public static implicit operator PART_t (int operand) => new PART_t(operand);

		public static implicit operator BODY_t(PART_t operand) => new BODY_t (operand.value);
		public static implicit operator ASSEMBLY_t(PART_t operand) => new ASSEMBLY_t (operand.value);
		public static implicit operator TOPOL_t(PART_t operand) => new TOPOL_t (operand.value);
		public static implicit operator ENTITY_t(PART_t operand) => new ENTITY_t (operand.value);
		/// <summary>
		/// Holds 0, as default(PART_t) does.
		/// </summary>
		public static readonly PART_t @null = new PART_t(0);
	}
}
