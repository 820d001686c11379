/*
 * Wraps a kernel part handle. Its conversion from PK.PART_t picks the most specific wrapper by
 * asking the kernel for the entity's class.
 */
namespace NXPK
{
	public class Part : Topol
	{
		protected internal Part(int part) : 
				base(part)
		{
		}

		public static unsafe implicit operator Part(PK.PART_t psEntity)
		{
			// A null handle returns before any kernel call; otherwise ask_class costs one query
			// per conversion. A body class yields Body, an assembly class yields Assembly, and any
			// other class yields a plain Part.
			if (psEntity == PK.PART_t.@null)
				return null;
			PK.CLASS_t partClass;
			PKException.TryCreate(PK.ENTITY.ask_class(psEntity, &partClass));
			switch (partClass)
			{
				case PK.CLASS_t.body:
					return new Body(psEntity);
				case PK.CLASS_t.assembly:
					return new Assembly(psEntity);
			}
			return new Part(psEntity);
		}

		public static implicit operator PK.PART_t(Part entity)
		{
			return entity != null ? new PK.PART_t(entity.Tag) : PK.PART_t.@null;
		}

		public static unsafe Part[] GetArrayFromPtr(PK.PART_t* ptr, int length, bool isFree = false)
		{
			unsafe
			{
				var rLst = new Part[length];
				// Each element goes through the class-checking conversion, so n handles mean n
				// class queries.
				for (int i = 0; i < length; i++)
					rLst[i] = (Part)ptr[i];

				if (isFree)
				{
					var error = PK.MEMORY.free(ptr);
					PKException.TryCreate(error);
				}
				return rLst;
			}

		}
		public static unsafe Part[] GetArrayFromArrayPtr(PK.PART.array_t ptr, bool isFree = false)
		{
			return GetArrayFromPtr(ptr.array, ptr.length, isFree);
		}

		public static unsafe PK.PART.array_t GetArrayPtrFromArray(Part[] array)
		{
			PK.PART_t* ptr = GetPtrFromArray(array);
			return new PK.PART.array_t(ptr, array.Length);
		}
	}
}
