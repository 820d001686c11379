/*
 * Exposes a native PK body as the managed Body, with properties that query its topology, its
 * children and its parent, and that bridge it to the matching NX object. Every collection getter
 * follows the same path: it calls a BODY.ask_* function with the addresses of a count and a buffer
 * pointer, passes the error code to PKException.TryCreate, then copies the buffer into a managed
 * array through GetArrayFromPtr with isFree true. Nothing is cached, so each property read issues
 * a new native call and returns a fresh array or wrapper. The implicit operators let a Body be
 * passed directly wherever a PK.BODY_t is expected.
 */
using NXOpen;
using PK;

namespace NXPK
{
    /// <summary>
    /// PK中的Body对象
    /// </summary>
    public class Body : Part, INxTag
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="body">-1表示充当空对象。其他表示有效的对象</param>
        protected internal Body(int body) : base(body) { }

        /// <summary>
        /// Children of body
        /// 判断这个子体
        /// </summary>
        public unsafe Body[] Childrens
        {
            get
            {
                // The options come from the struct's bool constructor and are passed by address
                // along with the two out parameters.
                BODY.ask_children_o_t options = new BODY.ask_children_o_t(true);
                int nChildren;
                BODY_t* children;
                // this converts to PK.BODY_t through the implicit operator below. nChildren and
                // children are written by the native call and are read only after the code has
                // been handed to TryCreate.
                var code = BODY.ask_children(this, &options, &nChildren, &children);
                PKException.TryCreate(code);
                // Passing true makes GetArrayFromPtr release the buffer that the native call
                // returned, once its handles have been copied into the managed array.
                return Body.GetArrayFromPtr(children, nChildren, true);
            }
        }

        /// <summary>
        /// Components contained in body
        /// </summary>
        public unsafe Shell[] Components
        {
            get
            {
                int nComp;
                SHELL_t* psShell;
                // Returns the same element type as Shells, but the data comes from
                // BODY.ask_components, a different native query.
                ERROR.code_t error = BODY.ask_components(this, &nComp, &psShell);
                PKException.TryCreate(error);
                return Shell.GetArrayFromPtr(psShell, nComp, true);
            }

        }

        /// <summary>
        /// Edges contained in body
        /// </summary>
        public unsafe Edge[] Edges
        {
            get
            {
                int nEdges;
                EDGE_t* psEdges;
                ERROR.code_t code = BODY.ask_edges(this, &nEdges, &psEdges);
                PKException.TryCreate(code);
                return Edge.GetArrayFromPtr(psEdges, nEdges, true);
            }
        }

        /// <summary>
        /// Faces contained in body
        /// </summary>
        public unsafe Face[] Faces
        {
            get
            {
                int nFaces;
                FACE_t* psFaces;
                ERROR.code_t code = BODY.ask_faces(this, &nFaces, &psFaces);
                PKException.TryCreate(code);
                return Face.GetArrayFromPtr(psFaces, nFaces, true);

            }
        }

        /// <summary>
        /// Fins contained in body
        /// </summary>
        public unsafe Fin[] Fins
        {
            get
            {
                int nFins;
                FIN_t* psFins;
                ERROR.code_t code = BODY.ask_fins(this, &nFins, &psFins);
                PKException.TryCreate(code);
                return Fin.GetArrayFromPtr(psFins, nFins, true);
            }
        }

        /// <summary>
        /// Loops contained in body
        /// </summary>
        public unsafe Loop[] Loops
        {
            get
            {

                int nLoops;
                LOOP_t* psLoops;
                ERROR.code_t code = BODY.ask_loops(this, &nLoops, &psLoops);
                PKException.TryCreate(code);

                return Loop.GetArrayFromPtr(psLoops, nLoops, true);
            }
        }

        /// <summary>
        /// Regions contained in body
        /// </summary>
        public unsafe Region[] Regions
        {
            get
            {
                int nRegions;
                REGION_t* psRegions;
                ERROR.code_t code = BODY.ask_regions(this, &nRegions, &psRegions);
                PKException.TryCreate(code);
                return Region.GetArrayFromPtr(psRegions, nRegions, true);
            }
        }

        /// <summary>
        /// Shells contained in body
        /// </summary>
        public unsafe Shell[] Shells
        {
            get
            {
                int nShells;
                SHELL_t* psShells;
                ERROR.code_t error = BODY.ask_shells(this, &nShells, &psShells);
                PKException.TryCreate(error);
                return Shell.GetArrayFromPtr(psShells, nShells, true);
            }
        }

        /// <summary>
        /// Vertices contained in body
        /// </summary>
        public unsafe Vertex[] Vertices
        {
            get
            {
                int nVertices;
                VERTEX_t* psVertices;
                ERROR.code_t code = BODY.ask_vertices(this, &nVertices, &psVertices);
                PKException.TryCreate(code);

                return Vertex.GetArrayFromPtr(psVertices, nVertices, true);
            }
        }

        /// <summary>
        /// Query the first topological face in a body
        /// </summary>
        public unsafe Face FirstFace
        {
            get
            {
                FACE_t psFace;
                ERROR.code_t code = BODY.ask_first_face(this, &psFace);
                PKException.TryCreate(code);
                return psFace;
            }
        }

        /// <summary>
        /// Query the first topological edge in a body
        /// </summary>
        public unsafe Edge FirstEdge
        {
            get
            {
                EDGE_t psEdge;
                ERROR.code_t code = BODY.ask_first_edge(this, &psEdge);
                PKException.TryCreate(code);
                return psEdge;
            }
        }

        /// <summary>
        /// Parent of Body
        /// </summary>
        public unsafe Body Parent
        {
            get
            {
                BODY.ask_parent_o_t options = new BODY.ask_parent_o_t(true);
                PK.BODY_t psParent;
                PK.ERROR.code_t code = PK.BODY.ask_parent(this, &options, &psParent);
                PKException.TryCreate(code);
                // Should the native call return @null, the getter yields null through Body's
                // implicit operator rather than a wrapper.
                return psParent;
            }
        }

        /// <summary>
        /// PK Body对象对应的NX的body
        /// </summary>
        public NXOpen.Tag NxTag
        {
            get
            {
                // this is converted implicitly to the parameter type the utility expects. The
                // lookup runs again on every read.
                return PK.Utility.AskObjectOfPsTag(this);
            }
        }

        /// <summary>
        /// PK Body对象对应的NX的body对象
        /// </summary>
        public NXOpen.TaggedObject NxObejct
        {
            // Resolves NxTag on each access, so one read makes two calls: the PK-to-NX tag lookup
            // and then NXObjectManager.Get.
            get => NXOpen.Utilities.NXObjectManager.Get(NxTag);
        }

        /// <summary>
        /// PK body对应的NX的body
        /// </summary>
        /// <returns></returns>
        public NXOpen.Tag CreateNxTag()
        {
            // Unlike NxTag, which calls AskObjectOfPsTag, this calls CreateObjFromPsTag, and each
            // call runs it again rather than returning an earlier result.
            return PK.Utility.CreateObjFromPsTag(this);
        }

        /// <summary>
        /// 从PK_Body_t对象创建Body对象
        /// </summary>
        /// <param name="psEntity"></param>
        /// <returns></returns>
        public static implicit operator Body(PK.BODY_t psEntity)
        {
            // The PK handle converts to the int tag that the constructor takes. The @null sentinel
            // yields null, so this conversion never produces a wrapper around the null handle.
            return psEntity != PK.BODY_t.@null ? new Body(psEntity) : null;
        }

        /// <summary>
        /// Body对象转化成PK_Body_t
        /// </summary>
        public static implicit operator PK.BODY_t(Body entity)
        {
            return entity != null ? new PK.BODY_t(entity.Tag) : PK.BODY_t.@null;
        }

        #region ptr数组和entityArray数组转换

        public static unsafe Body[] GetArrayFromPtr(BODY_t* ptr, int length, bool isFree = false)
        {
            // A negative length throws OverflowException here, before anything is freed.
            Body[] entityArray = new Body[length];
            for (int i = 0; i < length; i++)
                entityArray[i] = (Body)ptr[i];
            // The free follows the copy loop because the buffer is unreadable once released. A
            // failing free code still reaches TryCreate after the array is complete.
            if (isFree)
            {
                PK.ERROR.code_t code = PK.MEMORY.free(ptr);
                PKException.TryCreate(code);

            }
            return entityArray;

        }

        public static unsafe Body[] GetArrayFromArrayPtr(PK.BODY.array_t ptr, bool isFree = false)
        {
            // Unpacks the native array_t into its pointer and length and defers to
            // GetArrayFromPtr, so the same null and free rules apply.
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }

        public static unsafe PK.BODY.array_t GetArrayPtrFromArray(Body[] array)
        {
            // GetPtrFromArray is inherited. Its result is paired with array.Length, so the count
            // in the array_t matches the managed array.
            BODY_t* ptr = Body.GetPtrFromArray(array);
            return new PK.BODY.array_t(ptr, array.Length);
        }

        #endregion
    }
}
