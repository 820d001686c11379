/*
 * Sequential struct passed by pointer to the ellipse create and ask calls, holding a basis set, R1
 * and R2.
 */
using System.Runtime.InteropServices;

using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	[StructLayout(LayoutKind.Sequential)]
	public struct ELLIPSE_sf_t
	{
		public ELLIPSE_sf_t(AXIS2_sf_t basis_set, double R1, double R2)
		{
			this.basis_set = basis_set;
			this.R1 = R1;
			this.R2 = R2;
		}
		public AXIS2_sf_t basis_set;
		public double R1;
		public double R2;
	}
}
