/*
 * A seven-field bound description (bound, forward, distance, entity, nearest, nth_division, side)
 * set by one constructor. It has no version field and no defaults overload, so
 * default(bound_def_t) leaves every field zero.
 */
namespace PK
{
	public struct bound_def_t
	{
		public bound_t bound;

		public LOGICAL_t forward;

		public double distance;

		public ENTITY_t entity;

		public LOGICAL_t nearest;

		public int nth_division;

		public bound_side_t side;

		public bound_def_t(bound_t bound, LOGICAL_t forward, double distance, ENTITY_t entity, LOGICAL_t nearest, int nth_division, bound_side_t side)
		{
			this.bound = bound;
			this.forward = forward;
			this.distance = distance;
			this.entity = entity;
			this.nearest = nearest;
			this.nth_division = nth_division;
			this.side = side;
		}
	}
}
