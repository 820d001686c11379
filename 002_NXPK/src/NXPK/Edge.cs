/*
 * Wraps a kernel edge handle as an Edge whose properties each make one PK.EDGE query, pass the
 * error code to PKException.TryCreate and turn the returned handle or handle list into wrapper
 * objects. Every read goes back to the kernel, and nothing is cached between calls. List results
 * arrive in kernel-allocated buffers that GetArrayFromPtr copies into wrappers and then frees. The
 * implicit conversions and the array helpers move between raw PK.EDGE_t handles, kernel array
 * records and Edge arrays.
 */
using System;
using System.Collections.Generic;
using NXOpen;
using NXOpen.Utilities;

namespace NXPK
{
	/// <summary>
	/// Holds no state beyond the handle passed to the base constructor, so two Edge objects made
	/// from the same handle are separate instances.
	/// </summary>
	public class Edge : Topol, INxTag
	{
		protected internal Edge(int edge) : 
				base(edge)
		{
		}
		public unsafe Body Body
		{
			get
			{
				unsafe
				{
					PK.BODY_t body;
					// The body handle is written through a pointer to a stack local and turned
					// into a Body by implicit conversion on return.
					PK.ERROR.code_t err = PK.EDGE.ask_body(Tag, &body);
					PKException.TryCreate(err);
					return body;
				}
			}
		}
		public unsafe Curve Curve
		{
			get
			{
				unsafe
				{
					PK.CURVE_t curve;
					PK.ERROR.code_t err = PK.EDGE.ask_curve(Tag, &curve);
					PKException.TryCreate(err);
					return curve;
				}
			}
		}
		public unsafe Curve NominalCurve
		{
			get
			{
				unsafe
				{
					PK.CURVE_t curve;
					PK.ERROR.code_t err = PK.EDGE.ask_curve_nmnl(Tag, &curve);
					PKException.TryCreate(err);
					return curve;
				}
			}
		}
		public unsafe Face[] Faces
		{
			get
			{
				unsafe
				{
					int nFaces;
					PK.FACE_t* facesPtr = null;
					PK.ERROR.code_t err = PK.EDGE.ask_faces(Tag, &nFaces, &facesPtr);
					PKException.TryCreate(err);
					// Passing true frees the kernel-allocated face buffer once the handles are
					// copied, so facesPtr must not be touched after this call.
					return Face.GetArrayFromPtr(facesPtr, nFaces, true);
				}
			}
		}
		public unsafe Fin[] Fins
		{
			get
			{
				unsafe
				{
					int num;
					PK.FIN_t* finsPtr;
					PK.ERROR.code_t err = PK.EDGE.ask_fins(Tag, &num, &finsPtr);
					PKException.TryCreate(err);
					return Fin.GetArrayFromPtr(finsPtr, num, true);
				}
			}
		}
		public unsafe Edge Next
		{
			get
			{
				unsafe
				{
					PK.EDGE_t next;
					// Steps to the next edge in the same body; whenever the kernel hands back a
					// null handle, the conversion makes the result null.
					PK.ERROR.code_t err = PK.EDGE.ask_next_in_body(Tag, &next);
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
					int num;
					PK.SHELL_t* shellsPtr;
					PK.ERROR.code_t err = PK.EDGE.ask_shells(Tag, &num, &shellsPtr);
					PKException.TryCreate(err);
					return Shell.GetArrayFromPtr(shellsPtr, num, true);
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
					PK.ERROR.code_t err = PK.EDGE.ask_precision(Tag, &precision);
					PKException.TryCreate(err);
					return precision;
				}
			}
		}
		public unsafe Vertex[] Vertices
		{
			get
			{
				unsafe
				{
					List<Vertex> verticesList = new List<Vertex>();
					// The kernel writes two slots, so a two-element managed buffer pinned with
					// fixed is enough and there is no kernel buffer to free.
					PK.VERTEX_t[] vertices = new PK.VERTEX_t[2];
					fixed (PK.VERTEX_t* verticesPtr = vertices){
					PKException.TryCreate(PK.EDGE.ask_vertices(Tag, verticesPtr));}
					// Null slots are dropped, and a second slot equal to the first is kept once.
					// An edge with both ends at the same vertex yields one element, and one with
					// no vertices yields an empty array.
					if (vertices[0] != PK.VERTEX_t.@null)
						verticesList.Add(vertices[0]);
					if (vertices[1] != PK.VERTEX_t.@null && vertices[1] != vertices[0])
						verticesList.Add(vertices[1]);
					return verticesList.ToArray();
				}
			}
		}
		public unsafe EdgeConvexity AskConvexity(double angleTolerance = 0.00)
		{
			unsafe
			{
				// The tolerance passes through AskRadiansOfAngle first. With the default 0.00, or
				// any value that converts to zero or less, the options get false and 0.00;
				// otherwise they get true and the converted value.
				var toleranceRadians = PK.Math.AskRadiansOfAngle(angleTolerance);
				PK.EDGE.ask_convexity_o_t convexityOptions = toleranceRadians <= 0.0? new PK.EDGE.ask_convexity_o_t(false, 0.00) : new PK.EDGE.ask_convexity_o_t(true, toleranceRadians);
				PK.EDGE.convexity_t convexity;
				PK.ERROR.code_t err = PK.EDGE.ask_convexity(Tag, &convexityOptions, &convexity);
				PKException.TryCreate(err);
				// The cast keeps the kernel's numeric code, so the EdgeConvexity values must equal
				// the kernel's convexity codes; an unlisted code comes back as an unnamed enum
				// value.
				return (EdgeConvexity)convexity;
			}
		}
		public unsafe EdgeType AskType()
		{
			unsafe
			{
				PK.EDGE.ask_type_t askType;
				PK.ERROR.code_t err = PK.EDGE.ask_type(Tag, &askType);
				PKException.TryCreate(err);
				return new EdgeType(askType);
			}
		}

		/// <summary>
		/// Copies the three fields of the kernel's edge type record by plain numeric casts, so
		/// VertexTypes, Enclosure and FinTypes must carry the kernel's numbers.
		/// </summary>
		public struct EdgeType
		{
			public VertexTypes VertexType;
			public Enclosure Enclosure;
			public FinTypes FinType;
			internal EdgeType(PK.EDGE.ask_type_t askType)
			{
				this.VertexType = (VertexTypes)askType.vertex_type;
				this.Enclosure = (Enclosure)askType.enclosure;
				this.FinType = (FinTypes)askType.fins_type;
			}
		}
		public enum EdgeConvexity
		{
			Convex = 23597,
			Concave = 23598,
			SmoothFlat = 23590,
			SmoothConvex = 23591,
			SmoothConcave = 23592,
			SmoothInflection = 23593,
			SmoothVariable = 23594,
			KnifeConvex = 23595,
			KnifeConcave = 23596,
			Variable = 23599,
		}
		public enum FinTypes
		{
			Wireframe = 3700,
			Laminar = 3701,
			Normal = 3702,
			General = 3703,
		}

		public enum VertexTypes
		{
			Open = 3650,
			Closed = 3651,
			Ring = 3652,
		}

		/// <summary>
		/// Recomputed on every read: the kernel tag is mapped to an NX tag, and NxObejct then looks
		/// that tag up through NXObjectManager.
		/// </summary>
		public NXOpen.Tag NxTag { get => PK.Utility.AskObjectOfPsTag(Tag); }
		public NXOpen.TaggedObject NxObejct { get => NXObjectManager.Get(NxTag); }
		public static implicit operator Edge(PK.EDGE_t psEntity)
		{
			// A null handle becomes a null Edge; any other handle gets a fresh wrapper on every
			// conversion.
			return psEntity != PK.EDGE_t.@null ? new Edge(psEntity) : null;
		}

		public static implicit operator PK.EDGE_t(Edge entity)
		{
			// A null Edge maps back to the null handle rather than throwing.
			return entity != null ? new PK.EDGE_t(entity.Tag) : PK.EDGE_t.@null;
		}

		/// <summary>
		/// Copies length handles into wrappers, and a length of 0 gives an empty array. With isFree
		/// true the buffer is released through PK.MEMORY.free after the copy, and that call's error
		/// code is checked too.
		/// </summary>
		public static unsafe Edge[] GetArrayFromPtr(PK.EDGE_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Edge[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Edge)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		/// <summary>
		/// Unpacks a kernel array record into its pointer and length and forwards them to
		/// GetArrayFromPtr.
		/// </summary>
		public static unsafe Edge[] GetArrayFromArrayPtr(PK.EDGE.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		/// <summary>
		/// Builds a kernel array record from GetPtrFromArray and the managed array's length.
		/// </summary>
		public static unsafe PK.EDGE.array_t GetArrayPtrFromArray(Edge[] array)
		{
			PK.EDGE_t* ptr = GetPtrFromArray(array);
			return new PK.EDGE.array_t(ptr, array.Length);
		}
	}
}
