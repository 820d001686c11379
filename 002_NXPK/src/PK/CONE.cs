using System.Runtime.InteropServices;

namespace PK
{
	public class CONE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(CONE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe CONE_t* array;
			public int length;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_CONE_ask", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask(CONE_t cone, CONE_sf_t* cone_sf);
		[DllImport("pskernel.dll", EntryPoint = "PK_CONE_create", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t create(CONE_sf_t* cone_sf, CONE_t* cone);
		/// <summary>
		/// The frustum between the planes across the axis at range.low and range.high from the
		/// location; a range that reaches the apex is refused.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_CONE_make_solid_body", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t make_solid_body(CONE_t cone, INTERVAL_t range, BODY_t* body);
	}
}
