/*
 * Wraps a kernel face handle in a Face whose properties and methods issue PK.FACE queries, check
 * each error code with PKException.TryCreate and return wrapper objects. List results arrive as
 * kernel-allocated buffers that GetArrayFromPtr copies into Face, Edge, Loop or Vertex arrays and
 * then frees. The instance AskFacesAdjacent routes through the static overload. The conversion
 * operators and array helpers move between PK.FACE_t handles and Face objects.
 */
using NXOpen;	
using System.Runtime.CompilerServices;
using NXOpen.Utilities;

namespace NXPK
{
	public class Face : Topol, INxTag
	{
		protected internal Face(int face) : 
				base(face)
		{
		}

		public unsafe Body Body
		{
			get
			{
				unsafe
				{
					PK.BODY_t body;
					PK.ERROR.code_t err = PK.FACE.ask_body(Tag, &body);
					PKException.TryCreate(err);
					return body;
				}
			}
		}

		public unsafe Edge[] Edges
		{
			get
			{
				unsafe
				{
					int nEdges;
					PK.EDGE_t* edgesPtr;
					PK.ERROR.code_t err = PK.FACE.ask_edges(Tag, &nEdges, &edgesPtr);
					PKException.TryCreate(err);
					// Passing true frees the edge buffer after copying, so edgesPtr is dead past
					// this line.
					return Edge.GetArrayFromPtr(edgesPtr, nEdges, true);
				}
			}
		}

		public unsafe Loop FirstLoop
		{
			get
			{
				unsafe
				{
					PK.LOOP_t firstLoop;
					// Returns a single loop; Loop.Next can then step through the other loops of
					// this face.
					PK.ERROR.code_t err = PK.FACE.ask_first_loop(Tag, &firstLoop);
					PKException.TryCreate(err);
					return firstLoop;
				}
			}
		}
		public unsafe Loop[] Loops
		{
			get
			{
				unsafe
				{
					int nLoops;
					PK.LOOP_t* loopsPtr;
					PK.ERROR.code_t err = PK.FACE.ask_loops(Tag, &nLoops, &loopsPtr);
					PKException.TryCreate(err);
					return Loop.GetArrayFromPtr(loopsPtr, nLoops, true);
				}
			}
		}
		public unsafe Face Next
		{
			get
			{
				unsafe
				{
					PK.FACE_t next;
					PK.ERROR.code_t err = PK.FACE.ask_next_in_body(Tag, &next);
					PKException.TryCreate(err);
					return next;
				}
			}
		}
		public unsafe Shell[] Shells
		{
			get
			{
				unsafe
				{
					// Two slots are read into a pinned managed buffer. The second slot is kept
					// only when it is non-null and differs from the first.
					PK.SHELL_t[] shells = new PK.SHELL_t[2];
					fixed (PK.SHELL_t* ptr = shells)
					{
						PK.ERROR.code_t err = PK.FACE.ask_shells(Tag, ptr);
						PKException.TryCreate(err);
					}
					// If both slots come back null, the result is a one-element array holding null
					// rather than an empty array.
					return shells[1] != PK.SHELL_t.@null && shells[1] != shells[0] ? new[] { (Shell)shells[0], (Shell)shells[1] } : new[] { (Shell)shells[0] };
				}
			}
		}
		public unsafe Vertex[] Vertices
		{
			get
			{
				unsafe
				{
					int num;
					PK.VERTEX_t* vertexsPtr;
					PK.ERROR.code_t err = PK.FACE.ask_vertices(Tag, &num, &vertexsPtr);
					PKException.TryCreate(err);
					return Vertex.GetArrayFromPtr(vertexsPtr, num, true);
				}
			}
		}
		public unsafe Surface Surface
		{
			get
			{
				unsafe
				{
					PK.SURF_t surf;
					PKException.TryCreate(PK.FACE.ask_surf(Tag, &surf));
					return surf;
				}
			}
		}
		public Face[] AskFacesAdjacent(bool vertexConnected)
		{
			// Wraps this face in a one-element array so the single-face query takes the same path
			// as the static overload.
			return AskFacesAdjacent(new[] { this }, vertexConnected);
		}
		public unsafe bool AskOrientedSurface(out Surface surface)
		{
			unsafe
			{
				PK.SURF_t surf;
				PK.LOGICAL_t isReversed;
				// surface receives the surface handle, and the return value is the kernel's
				// reversed flag converted from PK.LOGICAL_t.
				PKException.TryCreate(PK.FACE.ask_oriented_surf(Tag, &surf, &isReversed));
				surface = surf;
				return isReversed;
			}
		}
		public unsafe Edge[] FindCommonEdges(Face other)
		{
			unsafe
			{
				int nEdge;
				PK.EDGE_t* edgePtr;
				// other is dereferenced for its Tag, so a null other throws NullReferenceException
				// before the kernel is reached. The common-edge buffer is freed after copying.
				PKException.TryCreate(PK.FACE.find_edges_common(Tag, other.Tag, &nEdge, &edgePtr));
				return Edge.GetArrayFromPtr(edgePtr, nEdge, true);
			}
		}
		public unsafe Loop FindOuterLoop()
		{
			unsafe
			{
				// The options record is built with a single true argument.
				PK.FACE.find_outer_loop_o_t options = new PK.FACE.find_outer_loop_o_t(true);
				PK.LOOP_t outerLoop;
				PKException.TryCreate(PK.FACE.find_outer_loop(Tag, &options, &outerLoop));
				return outerLoop;
			}
		}

		/// <summary>
		/// Returns the faces adjacent to a set of faces.
		/// </summary>
		public static unsafe Face[] AskFacesAdjacent(Face[] faces, bool vertexConnected)
		{
			unsafe
			{
				// The count comes from the managed array and the pointer from GetPtrFromArray.
				// vertexConnected travels only inside the options record, and the result buffer is
				// freed once it is copied into Face wrappers.
				int n_faces = faces.Length;
				var facesPtr = GetPtrFromArray(faces);
				PK.FACE.ask_faces_adjacent_o_t options = new PK.FACE.ask_faces_adjacent_o_t(vertexConnected);
				int num_adjacent_faces;
				PK.FACE_t* adjacent_faces;
				PKException.TryCreate(PK.FACE.ask_faces_adjacent(n_faces, facesPtr, &options, &num_adjacent_faces, &adjacent_faces));
				return GetArrayFromPtr(adjacent_faces, num_adjacent_faces, true);
			}
		}

		/// <summary>
		/// Each read maps the kernel tag to an NX tag anew, and NxObejct resolves that tag through
		/// NXObjectManager.
		/// </summary>
		public NXOpen.Tag NxTag { get => PK.Utility.AskObjectOfPsTag(Tag); }
		public NXOpen.TaggedObject NxObejct { get => NXObjectManager.Get(NxTag); }
		public static implicit operator Face(PK.FACE_t psEntity)
		{
			// A null handle gives a null Face; otherwise a new wrapper is made each time.
			return psEntity != PK.FACE_t.@null ? new Face(psEntity) : null;
		}

		public static implicit operator PK.FACE_t(Face entity)
		{
			return entity != null ? new PK.FACE_t(entity.Tag) : PK.FACE_t.@null;
		}

		/// <summary>
		/// Copies each handle in order into a Face. With isFree true the kernel buffer is freed
		/// afterwards and the free call's error code is checked; a length of 0 gives an empty
		/// array.
		/// </summary>
		public static unsafe Face[] GetArrayFromPtr(PK.FACE_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Face[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Face)ptr[i];

				if (isFree)
				{
					var error =PK.MEMORY.free (ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Face[] GetArrayFromArrayPtr(PK.FACE.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.FACE.array_t GetArrayPtrFromArray(Face[] array)
		{
			PK.FACE_t* ptr = GetPtrFromArray(array);
			return new PK.FACE.array_t(ptr, array.Length);
		}
	}

}
