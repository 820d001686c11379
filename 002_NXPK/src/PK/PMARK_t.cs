/*
 * Wraps an int in a PMARK_t struct that converts implicitly to and from int.
 */
namespace PK
{
	public struct PMARK_t
	{
		private int value;
		public int Value { get => value; set => this.value = value;  }
		public PMARK_t(int value) =>  this.value = value;

		public static implicit operator int(PMARK_t operand) => operand.value ;
		public static implicit operator PMARK_t (int operand) => new PMARK_t(operand);
		/// <summary>
		/// Holds 0, as default(PMARK_t) does.
		/// </summary>
		public static readonly PMARK_t @null = new PMARK_t(0);
	}
}
