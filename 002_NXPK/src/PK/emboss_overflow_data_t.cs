/*
 * Sequential struct of emboss overflow settings: interior and laminar overflow kinds, a sweep
 * direction vector and a laminar-walled flag.
 */
using System.Runtime.InteropServices;

using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	[StructLayout(LayoutKind.Sequential)]
	public struct emboss_overflow_data_t
	{
		public emboss_overflow_data_t(emboss_overflow_t interior_overflow, emboss_overflow_t laminar_overflow, VECTOR1_t sweep_direction, LOGICAL_t laminar_walled)
		{
			this.interior_overflow = interior_overflow;
			this.laminar_overflow = laminar_overflow;
			this.sweep_direction = sweep_direction;
			this.laminar_walled = laminar_walled;
		}
		/// <summary>
		/// The bool is ignored and the defaults are filled in: added interior, swept laminar,
		/// direction (0, 0, 1), walls off.
		/// </summary>
		public emboss_overflow_data_t(bool dummy) : this(emboss_overflow_t.added_c, emboss_overflow_t.swept_c, new VECTOR1_t(0, 0, 1), LOGICAL_t.@false) {}
		public emboss_overflow_t interior_overflow;
		public emboss_overflow_t laminar_overflow;
		public VECTOR1_t sweep_direction;
		public LOGICAL_t laminar_walled;
	}
}
