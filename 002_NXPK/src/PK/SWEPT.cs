/*
 * Declares the swept-surface calls of pskernel.dll. create builds a SWEPT_t from a SWEPT_sf_t,
 * which holds its profile as a CURVE_t handle and a VECTOR1_t direction, and ask fills such a
 * record from an existing surface.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class SWEPT
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SWEPT_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SWEPT_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_SWEPT_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(SWEPT_t swept, SWEPT_sf_t* swept_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_SWEPT_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(SWEPT_sf_t* swept_sf, SWEPT_t* swept);
	}
}
