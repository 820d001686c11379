/*
 * Declares the sphere calls of pskernel.dll: create turns a SPHERE_sf_t into a SPHERE_t, ask reads
 * one back, and make_solid_body builds a BODY_t from the sphere. Each returns an ERROR.code_t and
 * writes its result through a pointer to caller-provided storage.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class SPHERE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SPHERE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SPHERE_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_SPHERE_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(SPHERE_t sphere, SPHERE_sf_t* sphere_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_SPHERE_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(SPHERE_sf_t* sphere_sf, SPHERE_t* sphere);
		[DllImport("pskernel.dll", EntryPoint = "PK_SPHERE_make_solid_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t make_solid_body(SPHERE_t sphere, BODY_t* body);
	}
}
