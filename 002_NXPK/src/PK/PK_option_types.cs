namespace PK
{
	/// <summary>
	/// Option and result codes of kernel calls that are declared but that no wrapper calls. Only the
	/// members the declarations name are listed; the kernel stand-in never receives them.
	/// </summary>
	public enum transmit_format_t { neutral_c }
	public enum receive_compound_t { fail_c, split_c }
	public enum boolean_match_style_t { basic_c }
	public enum boolean_match_update_t { dflt_c }
	public enum boolean_match_t { exact_c }
	public enum boolean_region_t { include }
	public enum boolean_select_t { }
	public enum boolean_result_t { }
	public enum boolean_report_t { }
	public enum selector_type_t { off_c }
	public enum selector_split_t { fail_c }
	public enum emboss_overflow_t { added_c, swept_c }
	public enum emboss_sidewall_t { swept_c }
	public enum taper_method_t { isocline_c }
	public enum bound_t { }
	public enum bound_side_t { }
	public enum constrained_opt_t { perf_c }
	public enum constrained_update_t { default_c }
	public enum piecewise_rep_t { }
	public struct check_fault_t { }

	public class PARAM
	{
		public enum end_t { }
		public enum knot_t { }
		public enum twist_t { }
		public enum direction_t { }
	}
}
