/*
 * Boolean configuration options that the constructor marks as version 1. The bool overload ignores
 * its argument and sets no_tool_intersect and no_loop_intersect to false, and identical_intersect
 * and one_in_all_in to true.
 */
namespace PK
{
	public struct boolean_config_o_t
	{
		public int o_t_version;

		public LOGICAL_t no_tool_intersect;

		public LOGICAL_t no_loop_intersect;

		public LOGICAL_t identical_intersect;

		public LOGICAL_t one_in_all_in;

		public boolean_config_o_t(bool dummy)
			: this(LOGICAL_t.@false, LOGICAL_t.@false, LOGICAL_t.@true, LOGICAL_t.@true)
		{
		}

		public boolean_config_o_t(LOGICAL_t no_tool_intersect, LOGICAL_t no_loop_intersect, LOGICAL_t identical_intersect, LOGICAL_t one_in_all_in)
		{
			o_t_version = 1;
			this.no_tool_intersect = no_tool_intersect;
			this.no_loop_intersect = no_loop_intersect;
			this.identical_intersect = identical_intersect;
			this.one_in_all_in = one_in_all_in;
		}
	}
}
