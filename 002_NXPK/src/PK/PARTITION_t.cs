/*
 * Wraps an int in a PARTITION_t struct that converts implicitly to and from int, and to ENTITY_t
 * with the same number.
 */
namespace PK
{
	public struct PARTITION_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public PARTITION_t(int value) =>  this.value = value;

		public static implicit operator int(PARTITION_t operand) => operand.value ;
		public static implicit operator PARTITION_t (int operand) => new PARTITION_t(operand);

		public static implicit operator ENTITY_t(PARTITION_t operand) => new ENTITY_t (operand.value);
		/// <summary>
		/// Holds 0, as default(PARTITION_t) does.
		/// </summary>
		public static readonly PARTITION_t @null = new PARTITION_t(0);
	}
}
