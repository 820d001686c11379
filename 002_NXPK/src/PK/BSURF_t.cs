/*
 * Wraps one int in a struct that converts implicitly to and from int and to SURF_t, GEOM_t and
 * ENTITY_t, handing the same int to each target's constructor.
 */
namespace PK
{
	public struct BSURF_t
	{
		/// <summary>
		/// Never assigned, so it keeps the default value 0.
		/// </summary>
		public static readonly BSURF_t @null;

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

		public BSURF_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(BSURF_t operand)
		{
			return operand.value;
		}

		public static implicit operator BSURF_t(int operand)
		{
			return new BSURF_t(operand);
		}

		/// <summary>
		/// The number passes through unchanged, so a BSURF_t holding 7 becomes a SURF_t built from
		/// 7.
		/// </summary>
		public static implicit operator SURF_t(BSURF_t operand)
		{
			return new SURF_t(operand.value);
		}

		public static implicit operator GEOM_t(BSURF_t operand)
		{
			return new GEOM_t(operand.value);
		}

		public static implicit operator ENTITY_t(BSURF_t operand)
		{
			return new ENTITY_t(operand.value);
		}
	}
}
