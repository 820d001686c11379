/*
 * Gathers the array_t records for many handle types, one nested in each class, together with a few
 * small types: a callback delegate and an enum under ATTDEF, an enum under PMARK, and an empty
 * record under SESSION. Every array_t is a sequential pointer-and-int pair with the same
 * constructor, so a kernel list result can be held as one value.
 */
using System.Runtime.InteropServices;

namespace PK
{
	/// <summary>
	/// FIN.array_t fits the FIN_t** that BODY.ask_fins, EDGE.ask_fins and LOOP.ask_fins write.
	/// </summary>
	public class FIN
	{
		/// <summary>
		/// Sequential layout fixes the pointer first and the count second, the same shape as every
		/// other array_t here.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			/// <summary>
			/// Stores both values as given; the caller keeps length equal to the number of handles
			/// the pointer reaches.
			/// </summary>
			public unsafe array_t(FIN_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			/// <summary>
			/// Copying the struct copies only this pointer, so all copies name the same block.
			/// </summary>
			public unsafe FIN_t* array;
			public int length;
		}
	}

	/// <summary>
	/// SHELL.array_t fits the SHELL_t** that BODY.ask_shells, BODY.ask_components and
	/// EDGE.ask_shells write.
	/// </summary>
	public class SHELL
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SHELL_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SHELL_t* array;
			public int length;
		}
	}

	/// <summary>
	/// REGION.array_t fits the list that BODY.ask_regions writes.
	/// </summary>
	public class REGION
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(REGION_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe REGION_t* array;
			public int length;
		}
	}

	public class PART
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(PART_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe PART_t* array;
			public int length;
		}
	}

	/// <summary>
	/// ASSEMBLY_t converts implicitly to PART_t, TOPOL_t and ENTITY_t one element at a time, but
	/// this array's pointer does not; an ASSEMBLY_t* needs an explicit cast.
	/// </summary>
	public class ASSEMBLY
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ASSEMBLY_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ASSEMBLY_t* array;
			public int length;
		}
	}

	public class INSTANCE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(INSTANCE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe INSTANCE_t* array;
			public int length;
		}
	}

	/// <summary>
	/// PKObject.GetPtrFromArray(Topol[]) builds a block this record can pair with its length.
	/// </summary>
	public class TOPOL
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(TOPOL_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe TOPOL_t* array;
			public int length;
		}
	}

	public class GEOM
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(GEOM_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe GEOM_t* array;
			public int length;
		}
	}

	public class OFFSET
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(OFFSET_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe OFFSET_t* array;
			public int length;
		}
	}

	/// <summary>
	/// BLENDSF, FSURF and OFFSET match the Blend, Foreign and Offset overloads of
	/// PKObject.GetPtrFromArray.
	/// </summary>
	public class BLENDSF
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(BLENDSF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe BLENDSF_t* array;
			public int length;
		}
	}

	public class FSURF
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(FSURF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe FSURF_t* array;
			public int length;
		}
	}

	/// <summary>
	/// LINE, ICURVE, SPCURVE, FCURVE and TRCURVE each pair their own handle pointer with a count,
	/// and PKObject.GetPtrFromArray has an overload for each of their wrappers.
	/// </summary>
	public class LINE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(LINE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe LINE_t* array;
			public int length;
		}
	}

	public class ICURVE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ICURVE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ICURVE_t* array;
			public int length;
		}
	}

	public class SPCURVE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(SPCURVE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe SPCURVE_t* array;
			public int length;
		}
	}

	public class FCURVE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(FCURVE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe FCURVE_t* array;
			public int length;
		}
	}

	public class TRCURVE
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(TRCURVE_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe TRCURVE_t* array;
			public int length;
		}
	}

	/// <summary>
	/// ATTRIB and GROUP pair with the Attrib and Group overloads of GetPtrFromArray in the same
	/// way.
	/// </summary>
	public class ATTRIB
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ATTRIB_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ATTRIB_t* array;
			public int length;
		}
	}

	public class GROUP
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(GROUP_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe GROUP_t* array;
			public int length;
		}
	}

	public class ATTDEF
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ATTDEF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ATTDEF_t* array;
			public int length;
		}
		/// <summary>
		/// Called back with the name of an attribute definition met while receiving a partition.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.Cdecl)]
		public delegate void name_cb_f_t(POINTER_t context);
		/// <summary>
		/// cb_on_t has one member, mismatch_c, which is 0 because C# numbers from zero when no
		/// value is given.
		/// </summary>
		public enum cb_on_t
		{
			mismatch_c
		}
	}

	/// <summary>
	/// PMARK.array_t holds PMARK_t handles, the type that PKObject.GetPtrFromArray(PMark[])
	/// produces.
	/// </summary>
	public class PMARK
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(PMARK_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe PMARK_t* array;
			public int length;
		}
		/// <summary>
		/// at_current_mark_c is likewise 0, as the only member of new_at_mark_t.
		/// </summary>
		public enum new_at_mark_t
		{
			at_current_mark_c
		}
	}

	/// <summary>
	/// kernel_version_t declares no fields, so as a .NET struct it occupies one byte and carries no
	/// data.
	/// </summary>
	public class SESSION
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct kernel_version_t
		{
		}
	}
}
