/*
 * Declares the transform-creation call of pskernel.dll. create reads a 4x4 TRANSF_sf_t through its
 * pointer and writes the new TRANSF_t, which VECTOR.transform then takes by value.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class TRANSF
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(TRANSF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe TRANSF_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_TRANSF_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(TRANSF_sf_t* transf_sf, TRANSF_t* transf);
	}
}
