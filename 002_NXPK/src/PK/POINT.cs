/*
 * Declares the point calls of pskernel.dll, each returning an ERROR.code_t and delivering its
 * result through a pointer to storage the caller provides. create makes a point from a POINT_sf_t
 * and ask reads it back. ask_part and ask_vertex look up what holds the point, and
 * make_minimum_body builds a body on it.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class POINT
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			/// <summary>
			/// Pairs a pointer with a count so that a run of POINT_t handles travels as one record.
			/// It holds only the pointer, so the memory must stay valid, fixed or native, while the
			/// record is in use.
			/// </summary>
			public unsafe array_t(POINT_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe POINT_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_POINT_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(POINT_t point, POINT_sf_t* point_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_POINT_ask_part", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_part(POINT_t point, PART_t* part);
		[DllImport("pskernel.dll", EntryPoint = "PK_POINT_ask_vertex", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_vertex(POINT_t point, VERTEX_t* vertex);
		[DllImport("pskernel.dll", EntryPoint = "PK_POINT_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(POINT_sf_t* point_sf, POINT_t* point);
		/// <summary>
		/// A body of one vertex on the point.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_POINT_make_minimum_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t make_minimum_body(POINT_t point, BODY_t* body);
	}
}
