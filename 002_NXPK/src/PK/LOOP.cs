/*
 * Declares the loop bindings: queries from a loop to its body, face, edges, fins and vertices, a
 * fin walk and a loop walk, and checks of the loop's type and isolation. Each call returns an
 * ERROR.code_t.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class LOOP
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(LOOP_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe LOOP_t* array;
			public int length;
		}
		/// <summary>
		/// NXPK.LoopType takes the same numbers; the kernel stand-in mirrors them.
		/// </summary>
		public enum type_t
		{
			/// <summary>
			/// vertex_c, wire_c and error_c have no member in NXPK.LoopType, which names only 5412
			/// to 5414.
			/// </summary>
			vertex_c = 5410,
			wire_c = 5411,
			outer_c = 5412,
			inner_c = 5413,
			winding_c = 5414,
			error_c = 5415
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_body(LOOP_t loop, BODY_t* body);
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_edges", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_edges(LOOP_t loop, int* n_edges, EDGE_t** edges);
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_face", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_face(LOOP_t loop, FACE_t* face);
		/// <summary>
		/// Unlike ask_first_fin, this returns all fins at once as a count and an array.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_fins", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_fins(LOOP_t loop, int* n_fins, FIN_t** fins);
		/// <summary>
		/// Starts a fin walk from a single handle.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_first_fin", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_first_fin(LOOP_t loop, FIN_t* first_fin);
		/// <summary>
		/// Pairs with FACE.ask_first_loop to step through a face's loops; next_loop receives the
		/// following loop in the same face.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_next_in_face", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_next_in_face(LOOP_t loop, LOOP_t* next_loop);
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_type", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_type(LOOP_t loop, type_t* type);
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_ask_vertices", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_vertices(LOOP_t loop, int* n_vertices, VERTEX_t** vertices);
		/// <summary>
		/// Writes the answer as a LOGICAL_t, not a bool, through is_isolated.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_LOOP_is_isolated", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_isolated(LOOP_t loop, LOGICAL_t* is_isolated);
	}
}
