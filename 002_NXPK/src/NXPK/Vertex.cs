/*
 * Wraps a kernel vertex handle. Its properties query the kernel for the vertex's faces, isolated
 * loops, shells, body, point and precision, checking each error code through
 * PKException.TryCreate, and Precision can also be written back. List results come in
 * kernel-allocated buffers that GetArrayFromPtr copies into wrappers and frees. The conversions
 * and array helpers match those of the other topology wrappers.
 */
using NXOpen.Utilities;
using static NXPK.PKException;

namespace NXPK
{
	public class Vertex : Topol
	{
		protected internal Vertex(int vertex) : 
				base(vertex)
		{
		}

		public unsafe Face[] Faces
		{
			get
			{
				unsafe
				{
					int nFaces;
					PK.FACE_t* facesPtr;
					PK.ERROR.code_t err = PK.VERTEX.ask_faces(Tag, &nFaces, &facesPtr);
					PKException.TryCreate(err);
					// Passing true frees the face buffer after the copy.
					return Face.GetArrayFromPtr(facesPtr, nFaces, true);
				}
			}
		}
		public unsafe Loop[] IsolatedLoops
		{
			get
			{
				unsafe
				{
					int num;
					PK.LOOP_t* loopsPtr;
					PK.ERROR.code_t err = PK.VERTEX.ask_isolated_loops(Tag, &num, &loopsPtr);
					PKException.TryCreate(err);
					// The loop buffer is released after copying, and an empty result gives an
					// empty array.
					return Loop.GetArrayFromPtr(loopsPtr, num, true);
				}
			}
		}

		public unsafe Shell[] Shells
		{
			get
			{
				unsafe
				{
					int num;
					PK.SHELL_t* shellsPtr;
					PK.ERROR.code_t err = PK.VERTEX.ask_shells(Tag, &num, &shellsPtr);
					PKException.TryCreate(err);
					return Shell.GetArrayFromPtr(shellsPtr, num, true);
				}
			}
		}
		public unsafe Body Body
		{
			get
			{
				unsafe
				{
					PK.BODY_t body;
					PK.ERROR.code_t err = PK.VERTEX.ask_body(Tag, &body);
					PKException.TryCreate(err);
					return body;
				}
			}
		}

		public unsafe Point Point
		{
			get
			{
				unsafe
				{
					PK.POINT_t point;
					PK.ERROR.code_t err = PK.VERTEX.ask_point(Tag, &point);
					PKException.TryCreate(err);
					// The point handle is converted implicitly to a Point wrapper on return.
					return point;
				}
			}
		}
		public unsafe double Precision
		{
			get
			{
				unsafe
				{
					double precision;
					PK.ERROR.code_t err = PK.VERTEX.ask_precision(Tag, &precision);
					PKException.TryCreate(err);
					return precision;
				}
			}
			set
			{
				unsafe
				{
					// The setter sends value straight to the kernel with no check in this wrapper;
					// any rejection surfaces as an error code passed to PKException.TryCreate.
					PK.ERROR.code_t err = PK.VERTEX.set_precision(Tag, value);
					PKException.TryCreate(err);
				}
			}
		}

		public static implicit operator Vertex(PK.VERTEX_t psEntity)
		{
			// A null handle maps to null; any other handle gets a new wrapper on each conversion.
			return psEntity != PK.VERTEX_t.@null ? new Vertex(psEntity) : null;
		}

		public static implicit operator PK.VERTEX_t(Vertex entity)
		{
			return entity != null ? new PK.VERTEX_t(entity.Tag) : PK.VERTEX_t.@null;
		}

		/// <summary>
		/// Copies each handle in order. Freeing happens only after all wrappers are built, and only
		/// when isFree is true.
		/// </summary>
		public static unsafe Vertex[] GetArrayFromPtr(PK.VERTEX_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Vertex[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Vertex)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Vertex[] GetArrayFromArrayPtr(PK.VERTEX.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.VERTEX.array_t GetArrayPtrFromArray(Vertex[] array)
		{
			PK.VERTEX_t* ptr = GetPtrFromArray(array);
			return new PK.VERTEX.array_t(ptr, array.Length);
		}
	}

}
