/*
 * Holds one int and converts implicitly to and from int and to CURVE_t, GEOM_t and ENTITY_t,
 * passing the same int to each target's constructor.
 */
namespace PK
{
	public struct CPCURVE_t
	{
		/// <summary>
		/// Never assigned, so it keeps the default value 0.
		/// </summary>
		public static readonly CPCURVE_t @null;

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

		public CPCURVE_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(CPCURVE_t operand)
		{
			return operand.value;
		}

		public static implicit operator CPCURVE_t(int operand)
		{
			return new CPCURVE_t(operand);
		}

		/// <summary>
		/// The number passes through unchanged, so a CPCURVE_t holding 7 becomes a CURVE_t built
		/// from 7.
		/// </summary>
		public static implicit operator CURVE_t(CPCURVE_t operand)
		{
			return new CURVE_t(operand.value);
		}

		public static implicit operator GEOM_t(CPCURVE_t operand)
		{
			return new GEOM_t(operand.value);
		}

		public static implicit operator ENTITY_t(CPCURVE_t operand)
		{
			return new ENTITY_t(operand.value);
		}
	}
}
