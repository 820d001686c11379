/*
 * Declares the face bindings: queries from a face to its body, edges, loops, vertices, shells and
 * surface, walks over the faces in a body, and two searches. Each options struct gets o_t_version
 * 1 from its constructor, and list results come back as a count plus an array pointer.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class FACE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(FACE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe FACE_t* array;
			public int length;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_faces_adjacent_o_t
		{
			/// <summary>
			/// Sets the version and the flag together; a default instance leaves the version at 0.
			/// </summary>
			public ask_faces_adjacent_o_t(LOGICAL_t include_vertex_connected)
			{
				o_t_version = 1;
				this.include_vertex_connected = include_vertex_connected;
			}
			public int o_t_version;
			public LOGICAL_t include_vertex_connected;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct find_outer_loop_o_t
		{
			/// <summary>
			/// The bool is unused; only o_t_version is set, so this struct carries no real choices.
			/// </summary>
			public find_outer_loop_o_t(bool dummy)
			{
				o_t_version = 1;
			}
			public int o_t_version;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_body(FACE_t face, BODY_t* body);
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_edges", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_edges(FACE_t face, int* n_edges, EDGE_t** edges);
		/// <summary>
		/// The faces that share an edge, or with include_vertex_connected a vertex, with any of the
		/// given faces, those faces left out.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_faces_adjacent", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_faces_adjacent(int n_faces, FACE_t* faces, ask_faces_adjacent_o_t* options, int* n_adjacent_faces, FACE_t** adjacent_faces);
		/// <summary>
		/// Together with LOOP.ask_next_in_face, this walks a face's loops one at a time; ask_loops
		/// returns them as one array instead.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_first_loop", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_first_loop(FACE_t face, LOOP_t* first_loop);
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_loops", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_loops(FACE_t face, int* n_loops, LOOP_t** loops);
		/// <summary>
		/// Continues a walk begun with BODY.ask_first_face, writing the next face of the same body
		/// into next_face.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_next_in_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_next_in_body(FACE_t face, FACE_t* next_face);
		/// <summary>
		/// Unlike ask_surf below, this also writes a LOGICAL_t through reversed besides the surface
		/// handle.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_oriented_surf", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_oriented_surf(FACE_t face, SURF_t* surf, LOGICAL_t* reversed);
		/// <summary>
		/// shells points at two handles, written with the shells on the face's front and back.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_shells", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_shells(FACE_t face, SHELL_t* shells);
		/// <summary>
		/// Writes only the surface handle; ask_oriented_surf adds the reversed flag.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_surf", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_surf(FACE_t face, SURF_t* surf);
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_ask_vertices", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_vertices(FACE_t face, int* n_vertices, VERTEX_t** vertices);
		/// <summary>
		/// Takes two faces and returns the edges they share as a count and an array.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_find_edges_common", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t find_edges_common(FACE_t face_1, FACE_t face_2, int* n_edges, EDGE_t** edges);
		/// <summary>
		/// Writes one loop handle rather than an array; build options with the constructor above so
		/// its version reads 1.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_FACE_find_outer_loop", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t find_outer_loop(FACE_t face, find_outer_loop_o_t* options, LOOP_t* outer_loop);
	}
}
