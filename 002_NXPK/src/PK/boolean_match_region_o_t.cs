/*
 * Pairs two topology entities with a match type and tolerance, at version 1. The bool overload
 * casts ENTITY_t.@null to TOPOL_t for both entities and uses exact_c with tolerance 0.0.
 */
namespace PK
{
	public struct boolean_match_region_o_t
	{
		public int o_t_version;

		public TOPOL_t regionsI0;

		public TOPOL_t regionsI1;

		public boolean_match_t match_type;

		public double tolerance;

		public boolean_match_region_o_t(bool dummy)
			: this((TOPOL_t)ENTITY_t.@null, (TOPOL_t)ENTITY_t.@null, boolean_match_t.exact_c, 0.0)
		{
		}

		public boolean_match_region_o_t(TOPOL_t regionsI0, TOPOL_t regionsI1, boolean_match_t match_type, double tolerance)
		{
			o_t_version = 1;
			this.regionsI0 = regionsI0;
			this.regionsI1 = regionsI1;
			this.match_type = match_type;
			this.tolerance = tolerance;
		}
	}
}
