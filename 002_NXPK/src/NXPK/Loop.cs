/*
 * Wraps a kernel loop handle. Each property sends one PK.LOOP query, checks the code with
 * PKException.TryCreate and converts the answer to Body, Edge, Face, Fin or Vertex wrappers.
 * Array-valued properties receive kernel-allocated buffers that GetArrayFromPtr frees after
 * copying. Face.FirstLoop and Next together let a caller walk the loops of one face, and the
 * conversions and array helpers mirror those of the other topology classes.
 */
using System;
using NXOpen.Utilities;

namespace NXPK
{
	public class Loop : Topol
	{
		protected internal Loop(int loop) : 
				base(loop)
		{
		}
		public unsafe Body Body
		{
			get
			{
				unsafe
				{
					PK.BODY_t body;
					PK.ERROR.code_t err = PK.LOOP.ask_body(Tag, &body);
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
					int num;
					PK.EDGE_t* edgesPtr;
					PK.ERROR.code_t err = PK.LOOP.ask_edges(Tag, &num, &edgesPtr);
					PKException.TryCreate(err);
					// Passing true releases the kernel's edge buffer once the wrappers exist.
					return Edge.GetArrayFromPtr(edgesPtr, num, true);
				}
			}
		}
		public unsafe Face Face
		{
			get
			{
				unsafe
				{
					PK.FACE_t face;
					PK.ERROR.code_t err = PK.LOOP.ask_face(Tag, &face);
					PKException.TryCreate(err);
					return face;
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
					PK.ERROR.code_t err = PK.LOOP.ask_fins(Tag, &num, &finsPtr);
					PKException.TryCreate(err);
					return Fin.GetArrayFromPtr(finsPtr, num, true);
				}
			}
		}
		public unsafe Fin FirstFin
		{
			get
			{
				unsafe
				{
					PK.FIN_t fin;
					// Gives one starting fin, whereas Fins returns every fin of the loop in a
					// single freed buffer.
					PK.ERROR.code_t err = PK.LOOP.ask_first_fin(Tag, &fin);
					PKException.TryCreate(err);
					return fin;
				}
			}
		}
		public unsafe Loop Next
		{
			get
			{
				unsafe
				{
					PK.LOOP_t next;
					// Asks for the next loop in the same face. A null handle converts to a null
					// Loop, which a caller walking from Face.FirstLoop can use as its stop test.
					PK.ERROR.code_t err = PK.LOOP.ask_next_in_face(Tag, &next);
					PKException.TryCreate(err);
					return next;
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
					PK.VERTEX_t* vertexPtr;
					PK.ERROR.code_t err = PK.LOOP.ask_vertices(Tag, &num, &vertexPtr);
					PKException.TryCreate(err);
					return Vertex.GetArrayFromPtr(vertexPtr, num, true);
				}
			}
		}
		/// <summary>
		/// Vertex, wire and error loop types all collapse to Unknown; a failed query raises
		/// PKException.
		/// </summary>
		public unsafe LoopType Type
		{
			get
			{
				unsafe
				{
					PK.LOOP.type_t loopType;
					PKException.TryCreate(PK.LOOP.ask_type(Tag, &loopType));
					// The numeric cast comes first and is then overridden for the three listed
					// kernel types. Any other kernel value keeps its number, whether or not
					// LoopType names it.
					LoopType type = (LoopType)loopType;
					if (loopType == PK.LOOP.type_t.vertex_c || loopType == PK.LOOP.type_t.wire_c || loopType == PK.LOOP.type_t.error_c)
						type = LoopType.Unknown;
					return type;
				}
			}
		}
		public unsafe bool IsIsolated
		{
			get
			{
				unsafe
				{
					PK.LOGICAL_t isIsolated;
					// PK.LOGICAL_t is converted to bool on return.
					PKException.TryCreate(PK.LOOP.is_isolated(Tag, &isIsolated));
					return isIsolated;
				}
			}
		}
		public static implicit operator Loop(PK.LOOP_t psEntity)
		{
			// A null handle maps to null; any other handle gets a new wrapper.
			return psEntity != PK.LOOP_t.@null ? new Loop(psEntity) : null;
		}

		public static implicit operator PK.LOOP_t(Loop entity)
		{
			return entity != null ? new PK.LOOP_t(entity.Tag) : PK.LOOP_t.@null;
		}

		/// <summary>
		/// Copies handles into Loop wrappers and, with isFree set, frees the kernel buffer and
		/// checks that error code as well.
		/// </summary>
		public static unsafe Loop[] GetArrayFromPtr(PK.LOOP_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Loop[length];
				for (int i = 0; i < length; i++)
					rLst[i] = (Loop)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Loop[] GetArrayFromArrayPtr(PK.LOOP.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.LOOP.array_t GetArrayPtrFromArray(Loop[] array)
		{
			PK.LOOP_t* ptr = GetPtrFromArray(array);
			return new PK.LOOP.array_t(ptr, array.Length);
		}
	}
}
