/*
 * Turns arrays of managed wrappers into the unmanaged handle arrays that kernel functions take as
 * input. GetTagsPtr allocates kernel memory and writes one int tag per element. Each
 * GetPtrFromArray overload only reinterprets that same block as a pointer to its own handle type,
 * so every overload shares one allocation path.
 */
using PK;

namespace NXPK
{
    public partial class PKObject
    {
        /// <summary>
        /// The tags of the wrappers, a null wrapper as the null tag, in kernel memory of
        /// array.Length handles, as the kernel takes arrays. The caller frees it with MEMORY.free.
        /// Each wrapper's overload below gives the pointer as its own handle type.
        /// </summary>
        private static unsafe void* GetTagsPtr(PKObject[] array)
        {
            int* ptr;
            // The byte count is the element count times four, one int per tag, so three wrappers
            // ask for 12 bytes. The alloc's error code goes through PKException.TryCreate before
            // the loop writes through ptr.
            PKException.TryCreate(MEMORY.alloc(array.Length * sizeof(int), (void**)&ptr));
            // Element i goes to slot i, so order is kept. For [a, null, c] the block holds a.Tag,
            // 0, c.Tag, because a null wrapper becomes tag 0.
            for (int i = 0; i < array.Length; i++) ptr[i] = array[i] != null ? array[i].Tag : 0;
            // Returning void* lets each typed overload below cast the block without a conversion
            // per handle type.
            return ptr;
        }

        /// <summary>
        /// Each overload passes its typed array as PKObject[] through array covariance, which needs
        /// every wrapper to derive from PKObject, and then casts the result. The cast reads the
        /// block correctly only while each handle struct is laid out as a single int, as ASSEMBLY_t
        /// is.
        /// </summary>
        protected static unsafe ASSEMBLY_t* GetPtrFromArray(Assembly[] array) => (ASSEMBLY_t*)GetTagsPtr(array);
        protected static unsafe ATTDEF_t* GetPtrFromArray(Attdef[] array) => (ATTDEF_t*)GetTagsPtr(array);
        protected static unsafe ATTRIB_t* GetPtrFromArray(Attrib[] array) => (ATTRIB_t*)GetTagsPtr(array);
        /// <summary>
        /// Wrapper and handle names differ for some pairs, such as BSurface and BSURF_t here, Blend
        /// and BLENDSF_t, Foreign and FSURF_t, and Revolve and SPUN_t. The pairing in each
        /// signature decides which handle type a caller gets back.
        /// </summary>
        protected static unsafe BSURF_t* GetPtrFromArray(BSurface[] array) => (BSURF_t*)GetTagsPtr(array);
        protected static unsafe BLENDSF_t* GetPtrFromArray(Blend[] array) => (BLENDSF_t*)GetTagsPtr(array);
        protected static unsafe BODY_t* GetPtrFromArray(Body[] array) => (BODY_t*)GetTagsPtr(array);
        protected static unsafe CONE_t* GetPtrFromArray(Cone[] array) => (CONE_t*)GetTagsPtr(array);
        protected static unsafe CYL_t* GetPtrFromArray(Cylinder[] array) => (CYL_t*)GetTagsPtr(array);
        protected static unsafe EDGE_t* GetPtrFromArray(Edge[] array) => (EDGE_t*)GetTagsPtr(array);
        protected static unsafe ENTITY_t* GetPtrFromArray(Entity[] array) => (ENTITY_t*)GetTagsPtr(array);
        protected static unsafe FCURVE_t* GetPtrFromArray(FCurve[] array) => (FCURVE_t*)GetTagsPtr(array);
        protected static unsafe FACE_t* GetPtrFromArray(Face[] array) => (FACE_t*)GetTagsPtr(array);
        protected static unsafe FIN_t* GetPtrFromArray(Fin[] array) => (FIN_t*)GetTagsPtr(array);
        protected static unsafe FSURF_t* GetPtrFromArray(Foreign[] array) => (FSURF_t*)GetTagsPtr(array);
        protected static unsafe GEOM_t* GetPtrFromArray(Geom[] array) => (GEOM_t*)GetTagsPtr(array);
        protected static unsafe GROUP_t* GetPtrFromArray(Group[] array) => (GROUP_t*)GetTagsPtr(array);
        protected static unsafe ICURVE_t* GetPtrFromArray(ICurve[] array) => (ICURVE_t*)GetTagsPtr(array);
        protected static unsafe INSTANCE_t* GetPtrFromArray(Instance[] array) => (INSTANCE_t*)GetTagsPtr(array);
        protected static unsafe LINE_t* GetPtrFromArray(Line[] array) => (LINE_t*)GetTagsPtr(array);
        protected static unsafe LOOP_t* GetPtrFromArray(Loop[] array) => (LOOP_t*)GetTagsPtr(array);
        protected static unsafe OFFSET_t* GetPtrFromArray(Offset[] array) => (OFFSET_t*)GetTagsPtr(array);
        protected static unsafe PMARK_t* GetPtrFromArray(PMark[] array) => (PMARK_t*)GetTagsPtr(array);
        protected static unsafe PART_t* GetPtrFromArray(Part[] array) => (PART_t*)GetTagsPtr(array);
        protected static unsafe PLANE_t* GetPtrFromArray(Plane[] array) => (PLANE_t*)GetTagsPtr(array);
        protected static unsafe POINT_t* GetPtrFromArray(Point[] array) => (POINT_t*)GetTagsPtr(array);
        protected static unsafe REGION_t* GetPtrFromArray(Region[] array) => (REGION_t*)GetTagsPtr(array);
        protected static unsafe SPUN_t* GetPtrFromArray(Revolve[] array) => (SPUN_t*)GetTagsPtr(array);
        protected static unsafe SHELL_t* GetPtrFromArray(Shell[] array) => (SHELL_t*)GetTagsPtr(array);
        protected static unsafe SPCURVE_t* GetPtrFromArray(SpCurve[] array) => (SPCURVE_t*)GetTagsPtr(array);
        protected static unsafe SPHERE_t* GetPtrFromArray(Sphere[] array) => (SPHERE_t*)GetTagsPtr(array);
        protected static unsafe SURF_t* GetPtrFromArray(Surface[] array) => (SURF_t*)GetTagsPtr(array);
        protected static unsafe SWEPT_t* GetPtrFromArray(Swept[] array) => (SWEPT_t*)GetTagsPtr(array);
        protected static unsafe TOPOL_t* GetPtrFromArray(Topol[] array) => (TOPOL_t*)GetTagsPtr(array);
        protected static unsafe TORUS_t* GetPtrFromArray(Torus[] array) => (TORUS_t*)GetTagsPtr(array);
        protected static unsafe TRCURVE_t* GetPtrFromArray(TrCurve[] array) => (TRCURVE_t*)GetTagsPtr(array);
        protected static unsafe TRANSF_t* GetPtrFromArray(Transf[] array) => (TRANSF_t*)GetTagsPtr(array);
        protected static unsafe VERTEX_t* GetPtrFromArray(Vertex[] array) => (VERTEX_t*)GetTagsPtr(array);
    }
}
