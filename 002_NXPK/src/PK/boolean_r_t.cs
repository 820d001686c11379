/*
 * A result holder with no version field: a boolean_result_t, then two count-and-pointer pairs, one
 * for BODY_t entries and one for boolean_report_r_t entries.
 */
namespace PK
{
	public struct boolean_r_t
	{
		public boolean_result_t result;

		public int n_bodies;

		public unsafe BODY_t* bodies;

		public int n_reports;

		public unsafe boolean_report_r_t* reports;

		public unsafe boolean_r_t(boolean_result_t result, int n_bodies, BODY_t* bodies, int n_reports, boolean_report_r_t* reports)
		{
			this.result = result;
			this.n_bodies = n_bodies;
			this.bodies = bodies;
			this.n_reports = n_reports;
			this.reports = reports;
		}
	}
}
