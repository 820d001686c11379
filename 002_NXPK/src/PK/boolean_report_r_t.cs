/*
 * One report kind with a count and a raw pointer to the ENTITY_t values it lists; it has no
 * version field.
 */
namespace PK
{
	public struct boolean_report_r_t
	{
		public boolean_report_t report;

		public int n_entities;

		public unsafe ENTITY_t* entities;

		public unsafe boolean_report_r_t(boolean_report_t report, int n_entities, ENTITY_t* entities)
		{
			this.report = report;
			this.n_entities = n_entities;
			this.entities = entities;
		}
	}
}
