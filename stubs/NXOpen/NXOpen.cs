// Stand-in for NX, a whole CAD system that can't run here; it is not rebuilt. It holds only what
// the NXPK wrappers and PK.Utility call: NX object tags, TaggedObject, NXObjectManager.Get, and
// the table that relates NX objects to the tags of the kernel entities (stubs/pskernel) they
// stand on.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace NXOpen
{
    /// <summary>
    /// The tag of an NX object; Null names none.
    /// </summary>
    public enum Tag : uint
    {
        Null = 0
    }

    /// <summary>
    /// An NX object, standing on one kernel entity.
    /// </summary>
    public class TaggedObject
    {
        internal TaggedObject(Tag tag, int psTag)
        {
            Tag = tag;
            PsTag = psTag;
        }

        public Tag Tag { get; }

        internal int PsTag { get; }
    }

    /// <summary>
    /// What NX throws when a call fails.
    /// </summary>
    public class NXException : Exception
    {
        public NXException(string message) : base(message) { }
    }
}

namespace NXOpen.Utilities
{
    /// <summary>
    /// The NX objects of the session by tag, and the kernel tag each stands on.
    /// </summary>
    public static class NXObjectManager
    {
        private static readonly Dictionary<Tag, TaggedObject> objects = new Dictionary<Tag, TaggedObject>();
        private static readonly Dictionary<int, Tag> objectOfPsTag = new Dictionary<int, Tag>();

        public static TaggedObject Get(Tag tag)
        {
            return objects.TryGetValue(tag, out var taggedObject) ? taggedObject : null;
        }

        public static int AskPsTagOfObject(Tag tag)
        {
            return Find(tag).PsTag;
        }

        public static Tag AskObjectOfPsTag(int psTag)
        {
            return objectOfPsTag.TryGetValue(psTag, out var tag) ? tag : Tag.Null;
        }

        /// <summary>
        /// The NX object of a kernel body, made on the first call together with the objects of the
        /// body's faces and edges, as NX gives each of them one.
        /// </summary>
        public static Tag CreateObjFromPsTag(int psBody)
        {
            int psClass;
            if (PK_ENTITY_ask_class(psBody, out psClass) != 0 || psClass != PsClassBody)
                throw new NXException($"Kernel tag {psBody} is not a body");
            var tag = AskObjectOfPsTag(psBody);
            if (tag != Tag.Null) return tag;
            tag = Add(psBody);
            PK_BODY_ask_faces(psBody, out var nFaces, out var faces);
            PK_BODY_ask_edges(psBody, out var nEdges, out var edges);
            foreach (var psTopol in TakeKernelArray(nFaces, faces).Concat(TakeKernelArray(nEdges, edges)))
                Add(psTopol);
            return tag;
        }

        /// <summary>
        /// A new kernel curve trimmed to an NX curve or edge. The stand-in holds no NX curves, and its
        /// edges are closed rings, so the curve of an edge is a copy of its whole curve.
        /// </summary>
        public static int CreatePsTrimmedCurve(Tag curveOrEdge)
        {
            int psTag = Find(curveOrEdge).PsTag, curve, copy;
            if (PK_EDGE_ask_curve(psTag, out curve) != 0 || PK_ENTITY_copy(curve, out copy) != 0)
                throw new NXException($"Object {(uint)curveOrEdge} has no curve");
            return copy;
        }

        private static int[] TakeKernelArray(int n, IntPtr psTags)
        {
            var tags = new int[n];
            if (n > 0) Marshal.Copy(psTags, tags, 0, n);
            PK_MEMORY_free(psTags);
            return tags;
        }

        private static TaggedObject Find(Tag tag)
        {
            return Get(tag) ?? throw new NXException($"No object has tag {(uint)tag}");
        }

        private static Tag Add(int psTag)
        {
            var tag = (Tag)(objects.Count + 1);
            objects.Add(tag, new TaggedObject(tag, psTag));
            objectOfPsTag.Add(psTag, tag);
            return tag;
        }

        // The kernel's class number of a body, as 002_NXPK/src/PK/PK_base_types.cs gives it.
        private const int PsClassBody = 4042;

        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_ENTITY_ask_class(int entity, out int psClass);
        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_ENTITY_copy(int entity, out int copy);
        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_EDGE_ask_curve(int edge, out int curve);
        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_BODY_ask_faces(int body, out int n, out IntPtr faces);
        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_BODY_ask_edges(int body, out int n, out IntPtr edges);
        [DllImport("pskernel.dll", CallingConvention = CallingConvention.Cdecl)]
        private static extern int PK_MEMORY_free(IntPtr pointer);
    }
}
