/*
 * Base of every wrapper. It holds the kernel tag as an int and defines equality, hashing and
 * ToString on that tag plus the runtime type. Reflection-based helpers build wrappers of a generic
 * type from raw tags, and GetArrayFromPtr<T> reads a native buffer as consecutive ints before
 * optionally freeing it. Two static entry points hand NX tags to Utility and cast the results to
 * Topol or Curve.
 */
using PK;

namespace NXPK
{
    public partial class PKObject
    {
        #region Properties

        /// <summary>
        /// The setter is internal, so only this assembly can re-point a wrapper. Equals and
        /// GetHashCode depend on this value.
        /// </summary>
        public int Tag { get; internal set; }

        #endregion

        #region Constructors

        protected PKObject(int tag)
        {
            Tag = tag;
        }

        #endregion

        #region Public Methods

        public static Topol GetPsObject(NXOpen.Tag nxTag)
        {
            return (Topol)Utility.AskPsTagOfObject(nxTag);
        }

        public static Curve CreateTrimmedCurve(NXOpen.Tag cureOrEdge)
        {
            return (Curve)Utility.CreatePsTrimmedCurve(cureOrEdge);
        }

        #endregion

        #region Protected/Internal Methods

        /// <summary>
        /// Looks up an instance constructor, public or not, that takes exactly one int. If none is
        /// found it throws a PKException with code -1. The lookup is repeated on every call, once
        /// per element when filling arrays.
        /// </summary>
        protected internal static T ConstructObject<T>(int psEntity) where T : PKObject 
        {
            var type = typeof(T);
            var bindingFlags = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic;
            var ctor = type.GetConstructor(bindingFlags, null,new[] { typeof(int) }, null);
            if (ctor == null ) throw new PKException(-1, "No constructor found for: " + type);
            return ctor.Invoke(new object[] { psEntity }) as T;
        }

        protected static unsafe T[] GetArrayFromPtr<T>(void* ptr, int length, bool doFree) where T : PKObject
        {
            var array = new T[length];
            // The buffer is read as consecutive 32-bit ints. This fits only buffers whose elements
            // are single int-sized tags.
            int* ints = (int*)ptr;
            for (int i = 0; i < length; i++) array[i] = ConstructObject<T>(ints[i]);

            // The free runs after all length tags have been wrapped. If it fails, TryCreate throws
            // and the array is dropped.
            if (doFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }

        /// <summary>
        /// This overload always frees the buffer, so it is only for buffers the caller is meant to
        /// release.
        /// </summary>
        protected static unsafe T[] GetArrayFromPtr<T>(void* ptr, int length) where T : PKObject
        {
            return GetArrayFromPtr<T>(ptr, length, true);
        }

        #endregion

        #region Overridden Members

        protected bool Equals(PKObject other)
        {
            return Tag == other.Tag;
        }
        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // Requires identical runtime types. For example, new Group(7) and new Entity(7) share
            // hash 7 but are unequal, while two Group wrappers of tag 7 are equal.
            if (obj.GetType() != GetType()) return false;
            return Equals((PKObject)obj);
        }
        public override int GetHashCode()
        {
            // The tag itself is the hash. Equal objects always have equal tags, so hashing stays
            // consistent with Equals.
            return Tag;
        }
        public override string ToString()
        {
            // Gives the runtime type name and the tag, so a Point with tag 42 prints as "Point
            // 42".
            return string.Format("{0} {1}", GetType().Name, Tag);
        }

        #endregion
    }
}
