using NXOpen;	
using System.Runtime.CompilerServices;
using NXOpen.Utilities;

namespace NXPK
{
	/// <summary>
	/// Typed wrapper over a kernel face tag; each property is a fresh kernel query.
	/// </summary>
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
					PK.BODY_t bodyPtr;
					PK.ERROR.code_t err = PK.FACE.ask_body(Tag, &bodyPtr);
					PKException.TryCreate(err);
					return bodyPtr;
				}
			}
		}

		public unsafe Edge[] Edges
		{
			get
			{
				unsafe
				{
					int pos;
					PK.EDGE_t* edgesPtr;
					PK.ERROR.code_t err = PK.FACE.ask_edges(Tag, &pos, &edgesPtr);
					PKException.TryCreate(err);
					// The edge buffer belongs to the kernel and is freed once copied.
					return Edge.GetArrayFromPtr(edgesPtr, pos, true);
				}
			}
		}

		public unsafe Loop FirstLoop
		{
			get
			{
				unsafe
				{
					PK.LOOP_t loopPtr;
					PK.ERROR.code_t err = PK.FACE.ask_first_loop(Tag, &loopPtr);
					PKException.TryCreate(err);
					// A face without loops gives a null tag, which converts to a null Loop.
					return loopPtr;
				}
			}
		}
		public unsafe Loop[] Loops
		{
			get
			{
				unsafe
				{
					int pos;
					PK.LOOP_t* loopsPtr;
					PK.ERROR.code_t err = PK.FACE.ask_loops(Tag, &pos, &loopsPtr);
					PKException.TryCreate(err);
					return Loop.GetArrayFromPtr(loopsPtr, pos, true);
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
					// Null at the end of the body's face chain.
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
					// The kernel writes the shells on the face's two sides; the second is kept
					// only when it is non-null and differs from the first.
					PK.SHELL_t[] shellsPtr = new PK.SHELL_t[2];
					fixed (PK.SHELL_t* ptr = shellsPtr)
					{
						PK.ERROR.code_t err = PK.FACE.ask_shells(Tag, ptr);
						PKException.TryCreate(err);
					}
					// When both sides lie in one shell this returns a single element.
					return shellsPtr[1] != PK.SHELL_t.@null && shellsPtr[1] != shellsPtr[0] ? new[] { (Shell)shellsPtr[0], (Shell)shellsPtr[1] } : new[] { (Shell)shellsPtr[0] };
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
					PK.SURF_t surfPtr;
					PKException.TryCreate(PK.FACE.ask_surf(Tag, &surfPtr));
					return surfPtr;
				}
			}
		}
		/// <summary>
		/// Convenience form of the static overload for a single face.
		/// </summary>
		public Face[] AskFacesAdjacent(bool vertexConnected)
		{
			return AskFacesAdjacent(new[] { this }, vertexConnected);
		}
		/// <summary>
		/// The return value is the reversal flag, not success; the surface comes back through the
		/// out parameter.
		/// </summary>
		public unsafe bool AskOrientedSurface(out Surface surface)
		{
			unsafe
			{
				PK.SURF_t surfacePtr;
				PK.LOGICAL_t isReversed;
				PKException.TryCreate(PK.FACE.ask_oriented_surf(Tag, &surfacePtr, &isReversed));
				surface = surfacePtr;
				return isReversed;
			}
		}
		public unsafe Edge[] FindCommonEdges(Face other)
		{
			unsafe
			{
				int nEdge;
				PK.EDGE_t* edgePtr;
				// Throws through TryCreate when other is null, because other.Tag is read first.
				PKException.TryCreate(PK.FACE.find_edges_common(Tag, other.Tag, &nEdge, &edgePtr));
				return Edge.GetArrayFromPtr(edgePtr, nEdge, true);
			}
		}
		public unsafe Loop FindOuterLoop()
		{
			unsafe
			{
				// The option is constructed with true; its meaning comes from the kernel option
				// struct.
				PK.FACE.find_outer_loop_o_t options = new PK.FACE.find_outer_loop_o_t(true);
				PK.LOOP_t outerLoopPtr;
				PKException.TryCreate(PK.FACE.find_outer_loop(Tag, &options, &outerLoopPtr));
				return outerLoopPtr;
			}
		}

		/// <summary>
		/// Returns the faces adjacent to a set of faces.
		/// </summary>
		public static unsafe Face[] AskFacesAdjacent(Face[] faces, bool vertexConnected)
		{
			unsafe
			{
				PK.LOGICAL_t vertexConnectedPtr = vertexConnected;
				int n_faces = faces.Length;
				// Passes the wrappers as a native array of tags; faces must not be null.
				var facesPtr = GetPtrFromArray(faces);
				PK.FACE.ask_faces_adjacent_o_t options = new PK.FACE.ask_faces_adjacent_o_t(vertexConnectedPtr);
				int num_adjacent_faces;
				PK.FACE_t* adjacent_faces;
				PKException.TryCreate(PK.FACE.ask_faces_adjacent(n_faces, facesPtr, &options, &num_adjacent_faces, &adjacent_faces));
				// The adjacency buffer is kernel-allocated and freed after conversion.
				return GetArrayFromPtr(adjacent_faces, num_adjacent_faces, true);
			}
		}

		public NXOpen.Tag NxTag { get => PK.Utility.AskObjectOfPsTag(Tag); }
		public NXOpen.TaggedObject NxObejct { get => NXObjectManager.Get(NxTag); }
		public static implicit operator Face(PK.FACE_t psEntity)
		{
			return psEntity != PK.FACE_t.@null ? new Face(psEntity) : null;
		}

		public static implicit operator PK.FACE_t(Face entity)
		{
			return entity != null ? new PK.FACE_t(entity.Tag) : PK.FACE_t.@null;
		}

		/// <summary>
		/// With isFree set, the kernel buffer is released after conversion and must not be reused.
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
