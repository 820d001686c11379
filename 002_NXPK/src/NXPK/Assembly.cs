/*
 * Wraps the native assembly handle PK.ASSEMBLY_t in the managed Assembly class. It converts single
 * handles in both directions and turns native handle buffers into managed arrays. The array
 * helpers send every element through the implicit operator, so the rule that a null handle becomes
 * null also holds for arrays.
 */
namespace NXPK
{
    public class Assembly : Part
    {
        protected internal Assembly(int assembly) : base(assembly) { }


        #region 从psEntity创建一个entity

        public static implicit operator Assembly(PK.ASSEMBLY_t psEntity)
        {
            // The @null sentinel maps to a C# null rather than to a wrapper, so callers test
            // results with == null.
            return psEntity != PK.ASSEMBLY_t.@null ? new Assembly(psEntity) : null;
        }
        #endregion


        #region 将entity转换成psEntity

        public static implicit operator PK.ASSEMBLY_t(Assembly entity)
        {
            return entity != null ? new PK.ASSEMBLY_t(entity.Tag) : PK.ASSEMBLY_t.@null;
        }

        #endregion

        #region ptr数组和entityArray数组转换

        public static unsafe Assembly[] GetArrayFromPtr(PK.ASSEMBLY_t* ptr, int length, bool isFree = false)
        {

            Assembly[] entityArray = new Assembly[length];

            for (int i = 0; i < length; i++)
                entityArray[i] = (Assembly)ptr[i];


            // The free runs only after every element has been copied out, because the buffer
            // cannot be read once released.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);
            }


            return entityArray;
        }

        public static unsafe Assembly[] GetArrayFromArrayPtr(PK.ASSEMBLY.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.ASSEMBLY.array_t GetArrayPtrFromArray(Assembly[] array)
        {
            PK.ASSEMBLY_t* ptr = Assembly.GetPtrFromArray(array);
            return new PK.ASSEMBLY.array_t(ptr, array.Length);
        }

        #endregion
    }
}
