/*
 * Base wrapper for every topological kernel handle. Its conversion from PK.TOPOL_t asks the kernel
 * for the entity's class and builds the matching subclass, so a generic handle comes back as a
 * Vertex, Edge, Face and so on.
 */
using NXOpen.Utilities;
using NXOpen;


namespace NXPK
{
	public class Topol : Entity
	{
		protected internal Topol(int topol) : 
				base(topol)
		{
		}

		public static unsafe implicit operator Topol(PK.TOPOL_t psEntity)
		{
			// Null returns early without a kernel call. Eleven classes map to their own wrappers,
			// and any other class falls back to a plain Topol.
			if (psEntity == PK.TOPOL_t.@null)
				return null;
			PK.CLASS_t entityClass;
			PKException.TryCreate(PK.ENTITY.ask_class(psEntity, &entityClass));
			switch (entityClass)
			{
				case PK.CLASS_t.vertex:
					return new Vertex(psEntity);
				case PK.CLASS_t.edge:
					return new Edge(psEntity);
				case PK.CLASS_t.loop:
					return new Loop(psEntity);
				case PK.CLASS_t.face:
					return new Face(psEntity);
				case PK.CLASS_t.shell:
					return new Shell(psEntity);
				case PK.CLASS_t.body:
					return new Body(psEntity);
				case PK.CLASS_t.instance:
					return new Instance(psEntity);
				case PK.CLASS_t.assembly:
					return new Assembly(psEntity);
				case PK.CLASS_t.fin:
					return new Fin(psEntity);
				case PK.CLASS_t.region:
					return new Region(psEntity);
				case PK.CLASS_t.part:
					return new Part(psEntity);
			}
			return new Topol(psEntity);
		}

		public static implicit operator PK.TOPOL_t(Topol entity)
		{
			return entity != null ? new PK.TOPOL_t(entity.Tag) : PK.TOPOL_t.@null;
		}

		public static unsafe Topol[] GetArrayFromPtr(PK.TOPOL_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Topol[length];
				// Each element pays one ask_class query through the dispatching conversion. A
				// buffer of five handles costs five class queries, plus one free call when isFree
				// is set.
				for (int i = 0; i < length; i++)
					rLst[i] = (Topol)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Topol[] GetArrayFromArrayPtr(PK.TOPOL.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.TOPOL.array_t GetArrayPtrFromArray(Topol[] array)
		{
			PK.TOPOL_t* ptr = GetPtrFromArray(array);
			return new PK.TOPOL.array_t(ptr, array.Length);
		}
	}
}
