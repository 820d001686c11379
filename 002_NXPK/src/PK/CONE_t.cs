/*
 * Holds one int and converts implicitly to and from int and to SURF_t, GEOM_t and ENTITY_t,
 * passing the same int to each target's constructor.
 */
namespace PK
{
	public struct CONE_t
	{
		/// <summary>
		/// Never assigned, so it keeps the default value 0.
		/// </summary>
		public static readonly CONE_t @null;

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

		public CONE_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(CONE_t operand)
		{
			return operand.value;
		}

		/// <summary>
		/// Any int is accepted; nothing here checks the number.
		/// </summary>
		public static implicit operator CONE_t(int operand)
		{
			return new CONE_t(operand);
		}

		public static implicit operator SURF_t(CONE_t operand)
		{
			return new SURF_t(operand.value);
		}

		public static implicit operator GEOM_t(CONE_t operand)
		{
			return new GEOM_t(operand.value);
		}

		public static implicit operator ENTITY_t(CONE_t operand)
		{
			return new ENTITY_t(operand.value);
		}
	}
}
