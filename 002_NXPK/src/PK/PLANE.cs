/*
 * Declares the plane calls of pskernel.dll. create reads a PLANE_sf_t through its pointer and
 * writes the new PLANE_t through the second pointer, and ask fills a caller-owned PLANE_sf_t from
 * an existing plane; each returns an ERROR.code_t.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class PLANE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(PLANE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe PLANE_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_PLANE_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(PLANE_t plane, PLANE_sf_t* plane_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_PLANE_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(PLANE_sf_t* plane_sf, PLANE_t* plane);
	}
}
