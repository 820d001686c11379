using System.Runtime.InteropServices;

namespace PK
{
	/// <summary>
	/// The kernel's truth value, an int that is 0 or 1, converting to and from bool.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct LOGICAL_t
	{
		private int value;
		public LOGICAL_t(bool value) => this.value = value ? 1 : 0;
		public static implicit operator bool(LOGICAL_t operand) => operand.value != 0;
		public static implicit operator LOGICAL_t(bool operand) => new LOGICAL_t(operand);
		public static readonly LOGICAL_t @true = new LOGICAL_t(true);
		public static readonly LOGICAL_t @false = new LOGICAL_t(false);
	}

	public class ERROR
	{
		/// <summary>
		/// Every kernel function returns one of these. The kernel stand-in in stubs/pskernel
		/// returns the same numbers.
		/// </summary>
		public enum code_t
		{
			no_errors = 0,
			not_an_entity = 1,
			wrong_entity = 2,
			bad_value = 3,
			memory_full = 4
		}
	}

	/// <summary>
	/// Kernel class of an entity, as PK_ENTITY_ask_class gives it; the stand-in in stubs/pskernel
	/// uses the same numbers.
	/// </summary>
	public enum CLASS_t
	{
		partition = 4001,
		transf = 4002,
		point = 4003,
		line = 4010,
		circle = 4011,
		icurve = 4012,
		spcurve = 4013,
		fcurve = 4014,
		plane = 4020,
		cyl = 4021,
		cone = 4022,
		sphere = 4023,
		torus = 4024,
		bsurf = 4025,
		blendsf = 4026,
		offset = 4027,
		swept = 4028,
		spun = 4029,
		fsurf = 4030,
		part = 4040,
		assembly = 4041,
		body = 4042,
		instance = 4043,
		region = 4044,
		shell = 4045,
		face = 4046,
		loop = 4047,
		fin = 4048,
		edge = 4049,
		vertex = 4050
	}

	public class CLASS
	{
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(CLASS_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe CLASS_t* array;
			public int length;
		}
	}

	/// <summary>
	/// A position or direction of three doubles, laid out as the kernel's coord[3].
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct VECTOR_t
	{
		public fixed double coord[3];
		public VECTOR_t(double x, double y, double z)
		{
			coord[0] = x;
			coord[1] = y;
			coord[2] = z;
		}
		public static implicit operator double[](VECTOR_t vector) => Math.AskDoubleArray(vector.coord, 3);
	}

	/// <summary>
	/// A unit direction, laid out as VECTOR_t.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct VECTOR1_t
	{
		public fixed double coord[3];
		public VECTOR1_t(double x, double y, double z)
		{
			coord[0] = x;
			coord[1] = y;
			coord[2] = z;
		}
	}

	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct UV_t
	{
		public fixed double param[2];
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct INTERVAL_t
	{
		public INTERVAL_t(double low, double high)
		{
			this.low = low;
			this.high = high;
		}
		public double low;
		public double high;
	}

	/// <summary>
	/// An untyped pointer the kernel hands back unchanged, such as a callback's context.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct POINTER_t
	{
		private void* value;
		public static explicit operator POINTER_t(void* operand) => new POINTER_t { value = operand };
	}

	/// <summary>
	/// One UTF-16 code unit of a Unicode key.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct UCHAR_t
	{
		private ushort value;
	}
}
