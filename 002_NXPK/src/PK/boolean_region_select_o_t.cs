/*
 * Region-selection options at version 4, held as raw pointers with their counts. The bool overload
 * ignores its argument, selects include, and leaves every count 0 and every pointer null.
 */
namespace PK
{
	public struct boolean_region_select_o_t
	{
		public int o_t_version;

		public boolean_region_t select_type;

		/// <summary>
		/// n_region_selectors is the only count stored beside both selectors and selector_types.
		/// region_types has no count of its own here.
		/// </summary>
		public int n_region_selectors;

		public unsafe TOPOL_t* selectors;

		public unsafe boolean_select_t* selector_types;

		public int n_help_points;

		public unsafe VECTOR_t* help_points;

		public unsafe boolean_region_t* region_types;

		public unsafe boolean_region_select_o_t(bool dummy)
			: this(boolean_region_t.include, 0, null, null, 0, null, null)
		{
		}

		public unsafe boolean_region_select_o_t(boolean_region_t select_type, int n_region_selectors, TOPOL_t* selectors, boolean_select_t* selector_types, int n_help_points, VECTOR_t* help_points, boolean_region_t* region_types)
		{
			o_t_version = 4;
			this.select_type = select_type;
			this.n_region_selectors = n_region_selectors;
			this.selectors = selectors;
			this.selector_types = selector_types;
			this.n_help_points = n_help_points;
			this.help_points = help_points;
			this.region_types = region_types;
		}
	}
}
