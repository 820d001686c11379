namespace PK
{
	/// <summary>
	/// Number helpers for the declarations and wrappers.
	/// </summary>
	public static class Math
	{
		/// <summary>
		/// An angle in degrees, as the wrappers take it, in the radians the kernel takes.
		/// </summary>
		public static double AskRadiansOfAngle(double degrees)
		{
			return degrees * System.Math.PI / 180.0;
		}

		/// <summary>
		/// Copies length doubles from kernel memory into a new array.
		/// </summary>
		public static unsafe double[] AskDoubleArray(double* values, int length)
		{
			var array = new double[length];
			for (int i = 0; i < length; i++) array[i] = values[i];
			return array;
		}
	}
}
