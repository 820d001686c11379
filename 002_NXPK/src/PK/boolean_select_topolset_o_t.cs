/*
 * Topology-selection options at version 1: selectors and help points as count-and-pointer pairs,
 * plus target, tool and split settings. The bool overload ignores its argument and gives no
 * selectors or help points, off_c for target and tool, and fail_c for split_action.
 */
namespace PK
{
	public struct boolean_select_topolset_o_t
	{
		public int o_t_version;

		public int n_selectors;

		public unsafe TOPOL_t* selectors;

		public int n_help_points;

		public unsafe VECTOR_t* help_points;

		public selector_type_t target_select;

		public selector_type_t tool_select;

		public selector_split_t split_action;

		public unsafe boolean_select_topolset_o_t(bool dummy)
			: this(0, null, 0, null, selector_type_t.off_c, selector_type_t.off_c, selector_split_t.fail_c)
		{
		}

		public unsafe boolean_select_topolset_o_t(int n_selectors, TOPOL_t* selectors, int n_help_points, VECTOR_t* help_points, selector_type_t target_select, selector_type_t tool_select, selector_split_t split_action)
		{
			o_t_version = 1;
			this.n_selectors = n_selectors;
			this.selectors = selectors;
			this.n_help_points = n_help_points;
			this.help_points = help_points;
			this.target_select = target_select;
			this.tool_select = tool_select;
			this.split_action = split_action;
		}
	}
}
