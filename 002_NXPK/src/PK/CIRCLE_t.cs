/*
 * Wraps one int in a struct that converts implicitly to and from int and to CURVE_t, GEOM_t and
 * ENTITY_t, passing the same int to each target's constructor.
 */
namespace PK
{
	public struct CIRCLE_t
	{
		/// <summary>
		/// Never assigned, so it keeps the default value 0.
		/// </summary>
		public static readonly CIRCLE_t @null;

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

		public CIRCLE_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(CIRCLE_t operand)
		{
			return operand.value;
		}

		/// <summary>
		/// Any int is accepted; nothing here checks the number.
		/// </summary>
		public static implicit operator CIRCLE_t(int operand)
		{
			return new CIRCLE_t(operand);
		}

		public static implicit operator CURVE_t(CIRCLE_t operand)
		{
			return new CURVE_t(operand.value);
		}

		public static implicit operator GEOM_t(CIRCLE_t operand)
		{
			return new GEOM_t(operand.value);
		}

		public static implicit operator ENTITY_t(CIRCLE_t operand)
		{
			return new ENTITY_t(operand.value);
		}
	}
}
