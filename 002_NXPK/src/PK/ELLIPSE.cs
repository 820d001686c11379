/*
 * P/Invoke bindings to pskernel.dll that create an ellipse from an ELLIPSE_sf_t and read one back.
 * array_t is a sequential pointer-and-length pair for passing ellipse handles to native code.
 */
using System.Runtime.InteropServices;

using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	public class ELLIPSE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ELLIPSE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ELLIPSE_t* array;
			public int length;
		}
		/// <summary>
		/// Both calls return an ERROR.code_t and deliver their result through a pointer argument,
		/// which must point at valid storage.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ELLIPSE_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(ELLIPSE_sf_t* ellipse_sf, ELLIPSE_t* ellipse);
		[DllImport("pskernel.dll", EntryPoint = "PK_ELLIPSE_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(ELLIPSE_t ellipse, ELLIPSE_sf_t* ellipse_sf);
	}
}
