/*
 * Declares the spun-surface calls of pskernel.dll. create builds a SPUN_t from a SPUN_sf_t, which
 * carries its profile as a CURVE_t handle plus an axis, and ask fills such a record from an
 * existing surface.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class SPUN
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SPUN_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SPUN_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_SPUN_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(SPUN_t spun, SPUN_sf_t* spun_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_SPUN_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(SPUN_sf_t* spun_sf, SPUN_t* spun);
	}
}
