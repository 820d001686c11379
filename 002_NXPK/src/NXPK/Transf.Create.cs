using PK;
namespace NXPK
{
	public partial class Transf
	{
		/// <summary>
		/// A kernel transformation from a 4x4 matrix acting on column vectors, the translation in
		/// the last column; the kernel refuses a matrix it cannot use.
		/// </summary>
		public static unsafe Transf Create(double[,] matrix)
		{
			TRANSF_sf_t transfSf;
			for (int i = 0; i < 4; i++)
				for (int j = 0; j < 4; j++)
					transfSf.matrix[i * 4 + j] = matrix[i, j];
			TRANSF_t transf;
			PKException.TryCreate(TRANSF.create(&transfSf, &transf));
			return transf;
		}
	}
}
