/*
 * Declares cdecl P/Invoke bindings for the kernel's body queries in pskernel.dll. Each call
 * returns an ERROR.code_t and writes its results through pointers. List queries write a count to
 * an int and an array pointer to a BODY_t**, SHELL_t** or similar; array_t can then pair the two.
 * Single-handle queries write one handle.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class BODY
	{
		/// <summary>
		/// Sequential layout fixes the pointer before the count in memory. Copying the struct
		/// copies only the pointer, so both copies refer to one block.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(BODY_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe BODY_t* array;
			public int length;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_children_o_t
		{
			/// <summary>
			/// The bool is never read. Calling this constructor is what sets o_t_version to 1,
			/// whereas default(ask_children_o_t) or new ask_children_o_t() leaves it 0.
			/// </summary>
			public ask_children_o_t(bool dummy)
			{
				o_t_version = 1;
			}
			public int o_t_version;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_parent_o_t
		{
			/// <summary>
			/// Same pattern: pass the address of an instance built with this constructor so the
			/// version reads 1.
			/// </summary>
			public ask_parent_o_t(bool dummy)
			{
				o_t_version = 1;
			}
			public int o_t_version;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_children", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_children(BODY_t body, ask_children_o_t* options, int* n_children, BODY_t** children);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_components", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_components(BODY_t body, int* n_components, SHELL_t** components);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_edges", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_edges(BODY_t body, int* n_edges, EDGE_t** edges);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_faces", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_faces(BODY_t body, int* n_faces, FACE_t** faces);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_fins", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_fins(BODY_t body, int* n_fins, FIN_t** fins);
		/// <summary>
		/// ask_first_edge and ask_first_face start a walk that EDGE.ask_next_in_body and
		/// FACE.ask_next_in_body continue one handle at a time. This is an alternative to the
		/// arrays from ask_edges and ask_faces.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_first_edge", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_first_edge(BODY_t body, EDGE_t* first_edge);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_first_face", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_first_face(BODY_t body, FACE_t* first_face);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_loops", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_loops(BODY_t body, int* n_loops, LOOP_t** loops);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_parent", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_parent(BODY_t body, ask_parent_o_t* options, BODY_t* parent);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_regions", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_regions(BODY_t body, int* n_regions, REGION_t** regions);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_shells", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_shells(BODY_t body, int* n_shells, SHELL_t** shells);
		[DllImport("pskernel.dll", EntryPoint = "PK_BODY_ask_vertices", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_vertices(BODY_t body, int* n_vertices, VERTEX_t** vertices);
	}
}
