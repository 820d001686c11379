/*
 * Declares queries of pskernel.dll that take any SURF_t. ask_faces reports a count and an array of
 * FACE_t through two out-pointers. The array is allocated on the callee's side, because the caller
 * passes only the address of a pointer. ask_part writes one PART_t.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class SURF
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SURF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SURF_t* array;
			public int length;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct general_t
		{
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_SURF_ask_faces", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_faces(SURF_t surf, int* n_faces, FACE_t** faces);
		/// <summary>
		/// Null for a surface that no part owns.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_SURF_ask_part", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_part(SURF_t surf, PART_t* part);
	}
}
