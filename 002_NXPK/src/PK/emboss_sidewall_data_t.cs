/*
 * Sequential struct of emboss sidewall options: sidewall kind, taper method, draw direction, taper
 * angle, offset, and surface and body handles. It also holds n_multi_taper_edges with raw edge and
 * angle pointers, which it neither allocates nor releases.
 */
using System.Runtime.InteropServices;

using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	[StructLayout(LayoutKind.Sequential)]
	public struct emboss_sidewall_data_t
	{
		public unsafe emboss_sidewall_data_t(emboss_sidewall_t sidewall, taper_method_t taper_method, VECTOR1_t draw_direction, double taper_angle, double offset, SURF_t top_surface, BODY_t sidewall_body, int n_multi_taper_edges, EDGE_t* multi_taper_edges, double* multi_taper_angles)
		{
			this.sidewall = sidewall;
			this.taper_method = taper_method;
			this.draw_direction = draw_direction;
			this.taper_angle = taper_angle;
			this.offset = offset;
			this.top_surface = top_surface;
			this.sidewall_body = sidewall_body;
			this.n_multi_taper_edges = n_multi_taper_edges;
			this.multi_taper_edges = multi_taper_edges;
			this.multi_taper_angles = multi_taper_angles;
		}
		/// <summary>
		/// The bool is ignored and the defaults are filled in: swept sidewall, isocline taper,
		/// direction (0, 0, 1), zero angle and offset, null surface and body handles, and no
		/// multi-taper edges (count 0 with null pointers).
		/// </summary>
		public unsafe emboss_sidewall_data_t(bool dummy) : this(emboss_sidewall_t.swept_c, taper_method_t.isocline_c, new VECTOR1_t(0, 0, 1), 0, 0, (SURF_t)ENTITY_t.@null, (BODY_t)ENTITY_t.@null, 0, (EDGE_t*)0, (double*)0) {}
		public emboss_sidewall_t sidewall;
		public taper_method_t taper_method;
		public VECTOR1_t draw_direction;
		public double taper_angle;
		public double offset;
		public SURF_t top_surface;
		public BODY_t sidewall_body;
		public int n_multi_taper_edges;
		public unsafe EDGE_t* multi_taper_edges;
		public unsafe double* multi_taper_angles;
	}
}
