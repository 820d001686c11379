using System.Runtime.InteropServices;

namespace PK
{
	public class MEMORY
	{
		/// <summary>
		/// A block of bytes the kernel reads or writes.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct block_t
		{
		}
		/// <summary>
		/// Kernel memory, released with free.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_MEMORY_alloc", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t alloc(int n_bytes, void** pointer);
		/// <summary>
		/// Releases memory the kernel allocated, such as the arrays its functions return.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_MEMORY_free", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t free(void* pointer);
	}
}
