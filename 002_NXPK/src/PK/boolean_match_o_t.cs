/*
 * Matching options: a count and pointer to boolean_match_region_o_t entries, plus automatic-match
 * settings, marked as version 4. The bool overload ignores its argument and gives no regions,
 * auto_match false, tolerance 0.0, basic_c style and dflt_c update.
 */
namespace PK
{
	public struct boolean_match_o_t
	{
		public int o_t_version;

		public int n_match_regions;

		/// <summary>
		/// A raw pointer to n_match_regions region structs, which must stay in place while these
		/// options are in use.
		/// </summary>
		public unsafe boolean_match_region_o_t* match_regions;

		public LOGICAL_t auto_match;

		public double auto_match_tol;

		public boolean_match_style_t match_style;

		public boolean_match_update_t update;

		public unsafe boolean_match_o_t(bool dummy)
			: this(0, null, LOGICAL_t.@false, 0.0, boolean_match_style_t.basic_c, boolean_match_update_t.dflt_c)
		{
		}

		public unsafe boolean_match_o_t(int n_match_regions, boolean_match_region_o_t* match_regions, LOGICAL_t auto_match, double auto_match_tol, boolean_match_style_t match_style, boolean_match_update_t update)
		{
			o_t_version = 4;
			this.n_match_regions = n_match_regions;
			this.match_regions = match_regions;
			this.auto_match = auto_match;
			this.auto_match_tol = auto_match_tol;
			this.match_style = match_style;
			this.update = update;
		}
	}
}
