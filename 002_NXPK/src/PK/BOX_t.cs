/*
 * Holds six doubles in a 48-byte inline buffer and turns them into a double[] through
 * Math.AskDoubleArray. Only the buffer's first field is declared, so both constructors pin it and
 * write slots 0 to 5 by pointer offset.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PK
{
	public struct BOX_t
	{
		[StructLayout(LayoutKind.Sequential, Size = 48), UnsafeValueType]
		public struct e
		{
			public double FixedElementField;
		}

		public e coord;

		public unsafe BOX_t(double[] coord)
		{
			// Pinning is needed because this in a struct constructor is a reference to storage
			// that may move. An array shorter than six elements throws at the first missing index,
			// and elements past index 5 are ignored.
			fixed (double* fixedElementField = &this.coord.FixedElementField)
			{
				fixedElementField[0] = coord[0];
				fixedElementField[1] = coord[1];
				fixedElementField[2] = coord[2];
				fixedElementField[3] = coord[3];
				fixedElementField[4] = coord[4];
				fixedElementField[5] = coord[5];
			}
		}

		public unsafe BOX_t(double coordI0, double coordI1, double coordI2, double coordI3, double coordI4, double coordI5)
		{
			fixed (double* fixedElementField = &coord.FixedElementField)
			{
				fixedElementField[0] = coordI0;
				fixedElementField[1] = coordI1;
				fixedElementField[2] = coordI2;
				fixedElementField[3] = coordI3;
				fixedElementField[4] = coordI4;
				fixedElementField[5] = coordI5;
			}
		}

		public static unsafe implicit operator double[](BOX_t box)
		{
			// box is a by-value parameter, so its address needs no fixed; the pointer is valid
			// only during this call.
			return Math.AskDoubleArray(&box.coord.FixedElementField, 6);
		}
	}
}
