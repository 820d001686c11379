using System.Runtime.InteropServices;

namespace PK
{
	/// <summary>
	/// Where an edge lies against its body; the numbers are those of NXPK.Enclosure.
	/// </summary>
	public enum enclosure_t
	{
		inside_c = 5701,
		outside_c = 5702,
		on_c = 5703
	}

	public class EDGE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(EDGE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe EDGE_t* array;
			public int length;
		}
		/// <summary>
		/// The numbers are those of NXPK.Edge.EdgeConvexity, which is cast from this one.
		/// </summary>
		public enum convexity_t
		{
			smooth_flat_c = 23590,
			smooth_convex_c = 23591,
			smooth_concave_c = 23592,
			smooth_inflection_c = 23593,
			smooth_variable_c = 23594,
			knife_convex_c = 23595,
			knife_concave_c = 23596,
			convex_c = 23597,
			concave_c = 23598,
			variable_c = 23599
		}
		/// <summary>
		/// With have_angle_tol, faces meeting at less than angle_tol radians count as smooth.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_convexity_o_t
		{
			public ask_convexity_o_t(LOGICAL_t have_angle_tol, double angle_tol)
			{
				o_t_version = 1;
				this.have_angle_tol = have_angle_tol;
				this.angle_tol = angle_tol;
			}
			public int o_t_version;
			public LOGICAL_t have_angle_tol;
			public double angle_tol;
		}
		/// <summary>
		/// The numbers are those of NXPK.Edge.VertexTypes and FinTypes.
		/// </summary>
		public enum vertex_type_t
		{
			open_c = 3650,
			closed_c = 3651,
			ring_c = 3652
		}
		public enum fins_type_t
		{
			wireframe_c = 3700,
			laminar_c = 3701,
			normal_c = 3702,
			general_c = 3703
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_type_t
		{
			public vertex_type_t vertex_type;
			public enclosure_t enclosure;
			public fins_type_t fins_type;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_body(EDGE_t edge, BODY_t* body);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_convexity", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_convexity(EDGE_t edge, ask_convexity_o_t* options, convexity_t* convexity);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_curve", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_curve(EDGE_t edge, CURVE_t* curve);
		/// <summary>
		/// The nominal curve of a tolerant edge; null for an exact edge.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_curve_nmnl", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_curve_nmnl(EDGE_t edge, CURVE_t* curve);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_faces", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_faces(EDGE_t edge, int* n_faces, FACE_t** faces);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_fins", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_fins(EDGE_t edge, int* n_fins, FIN_t** fins);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_next_in_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_next_in_body(EDGE_t edge, EDGE_t* next_edge);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_precision", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_precision(EDGE_t edge, double* precision);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_shells", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_shells(EDGE_t edge, int* n_shells, SHELL_t** shells);
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_type", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_type(EDGE_t edge, ask_type_t* edge_type);
		/// <summary>
		/// vertices points at two handles, written with the start and end vertex; null for a ring edge.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_EDGE_ask_vertices", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_vertices(EDGE_t edge, VERTEX_t* vertices);
	}
}
