/*
 * Declares the cylinder bindings. create makes a cylinder from a CYL_sf_t, ask reads one back into
 * a CYL_sf_t, and make_solid_body turns a cylinder plus an INTERVAL_t into a BODY_t written
 * through its last pointer.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class CYL
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(CYL_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			/// <summary>
			/// Pairs a CYL_t pointer with its count, as the other handle groups do.
			/// </summary>
			public unsafe CYL_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_CYL_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(CYL_t cyl, CYL_sf_t* cyl_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_CYL_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(CYL_sf_t* cyl_sf, CYL_t* cyl);
		/// <summary>
		/// The body between the planes across the axis at range.low and range.high from the location.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_CYL_make_solid_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t make_solid_body(CYL_t cyl, INTERVAL_t range, BODY_t* body);
	}
}
