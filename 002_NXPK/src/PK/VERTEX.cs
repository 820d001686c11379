/*
 * P/Invoke bindings to the kernel's vertex functions. Each returns an ERROR.code_t and writes its
 * answer through pointers the caller passes. The calls that return several entities (faces,
 * isolated loops, shells) write a count and a pointer to an array. ask_precision and set_precision
 * read and write the same vertex value.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class VERTEX
	{
		/// <summary>
		/// Sequential layout keeps the pointer before the length, so the struct matches a native
		/// pair of that form.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(VERTEX_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe VERTEX_t* array;
			public int length;
		}
		/// <summary>
		/// Cdecl matches the C exports of pskernel.dll. CharSet has no effect, as no call takes a
		/// string.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_body(VERTEX_t vertex, BODY_t* body);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_faces", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_faces(VERTEX_t vertex, int* n_faces, FACE_t** faces);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_isolated_loops", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_isolated_loops(VERTEX_t vertex, int* n_loops, LOOP_t** loops);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_point", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_point(VERTEX_t vertex, POINT_t* point);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_precision", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_precision(VERTEX_t vertex, double* precision);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_ask_shells", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_shells(VERTEX_t vertex, int* n_shells, SHELL_t** shells);
		[DllImport("pskernel.dll", EntryPoint = "PK_VERTEX_set_precision", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t set_precision(VERTEX_t vertex, double precision);
	}
}
