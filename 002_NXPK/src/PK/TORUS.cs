/*
 * Declares the torus calls of pskernel.dll: create turns a TORUS_sf_t, with major and minor radii
 * about its basis set, into a TORUS_t, ask reads one back, and make_solid_body builds a BODY_t
 * from it. Results come back through caller-owned pointers, and each call returns an ERROR.code_t.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class TORUS
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(TORUS_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe TORUS_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_TORUS_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(TORUS_t torus, TORUS_sf_t* torus_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_TORUS_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(TORUS_sf_t* torus_sf, TORUS_t* torus);
		[DllImport("pskernel.dll", EntryPoint = "PK_TORUS_make_solid_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t make_solid_body(TORUS_t torus, BODY_t* body);
	}
}
