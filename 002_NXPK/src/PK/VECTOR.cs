using System.Runtime.InteropServices;

namespace PK
{
	public class VECTOR
	{
		/// <summary>
		/// Equal within the kernel's linear precision.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_VECTOR_is_equal", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_equal(VECTOR_t vector_1, VECTOR_t vector_2, LOGICAL_t* is_equal);
		/// <summary>
		/// Parallel or anti-parallel within the kernel's angular precision.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_VECTOR_is_parallel", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_parallel(VECTOR_t vector_1, VECTOR_t vector_2, LOGICAL_t* is_parallel);
		[DllImport("pskernel.dll", EntryPoint = "PK_VECTOR_is_zero", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_zero(VECTOR_t vector, LOGICAL_t* is_zero);
		/// <summary>
		/// Transforms the vector as a position.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_VECTOR_transform", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t transform(VECTOR_t vector, TRANSF_t transf, VECTOR_t* transformed_vector);
	}
}
