using PK;

namespace NXPK
{
	/// <summary>
	/// Base of the curve wrappers; conversion from a kernel tag picks the subclass by its kernel
	/// class, as Surface's does.
	/// </summary>
	public partial class Curve : Geom
	{
		protected internal Curve(int curve) : base(curve) {}

		public static unsafe implicit operator Curve(CURVE_t psEntity)
		{
			if (psEntity == CURVE_t.@null)
				return null;
			CLASS_t curveClass;
			PKException.TryCreate(ENTITY.ask_class(psEntity, &curveClass));
			switch (curveClass)
			{
				case CLASS_t.line:
					return new Line(psEntity);
				case CLASS_t.icurve:
					return new ICurve(psEntity);
				case CLASS_t.spcurve:
					return new SpCurve(psEntity);
				case CLASS_t.fcurve:
					return new FCurve(psEntity);
				default:
					return new Curve(psEntity);
			}
		}

		public static implicit operator CURVE_t(Curve entity)
		{
			return entity != null ? new CURVE_t(entity.Tag) : CURVE_t.@null;
		}
	}
}
