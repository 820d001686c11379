using System.Runtime.InteropServices;

namespace PK
{
	/// <summary>
	/// Standard forms the wrappers fill and read. Sequential layout: field order is the native
	/// record's, and the kernel stand-in in stubs/pskernel declares the same records.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct AXIS1_sf_t
	{
		public VECTOR_t location;
		public VECTOR1_t axis;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct AXIS2_sf_t
	{
		public VECTOR_t location;
		public VECTOR1_t axis;
		public VECTOR1_t ref_direction;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct POINT_sf_t
	{
		public POINT_sf_t(VECTOR_t position)
		{
			this.position = position;
		}
		public VECTOR_t position;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct PLANE_sf_t
	{
		public AXIS2_sf_t basis_set;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct CYL_sf_t
	{
		public AXIS2_sf_t basis_set;
		public double radius;
	}

	/// <summary>
	/// radius is the radius at basis_set.location; the cone widens along the axis by semi_angle.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct CONE_sf_t
	{
		public AXIS2_sf_t basis_set;
		public double radius;
		public double semi_angle;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct SPHERE_sf_t
	{
		public AXIS2_sf_t basis_set;
		public double radius;
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct TORUS_sf_t
	{
		public AXIS2_sf_t basis_set;
		public double major_radius;
		public double minor_radius;
	}

	/// <summary>
	/// The profile curve spun about the axis.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct SPUN_sf_t
	{
		public CURVE_t curve;
		public AXIS1_sf_t axis;
	}

	/// <summary>
	/// The profile curve swept along the direction.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct SWEPT_sf_t
	{
		public CURVE_t curve;
		public VECTOR1_t direction;
	}

	/// <summary>
	/// A 4x4 matrix by rows, acting on column vectors: the translation is in the last column.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public unsafe struct TRANSF_sf_t
	{
		public fixed double matrix[16];
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct BSURF_sf_t
	{
	}
}
