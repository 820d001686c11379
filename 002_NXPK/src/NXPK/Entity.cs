/*
 * Each property and method here passes the wrapper's Tag to an ENTITY kernel call that writes its
 * result through a pointer. The returned error code goes through PKException.TryCreate, which
 * throws on anything but no_errors, and the raw result is then converted to a wrapper. No result
 * is cached, so every read is a fresh kernel call and reflects the current model. The array
 * helpers follow the same pattern as the derived wrappers, and OwningGroups relies on Group's
 * freeing variant to release the kernel's buffer.
 */
using PK;

namespace NXPK
{
	public partial class Entity : PKObject
    {
        #region External Properties

        /// <summary>
        /// Reads the kernel class of the tag on each access. An invalid tag surfaces as a
        /// PKException, not as a default value.
        /// </summary>
        public unsafe CLASS_t Class
        {
            get
            {
                CLASS_t ent_class;
                ERROR.code_t errCode = ENTITY.ask_class((ENTITY_t)this.Tag, &ent_class);
                PKException.TryCreate(errCode);
                return ent_class;
            }
        }
        
        public unsafe string Description
        {
            get
            {
                // The options struct is built fresh on every read, and the string comes back
                // through an out parameter. The error check runs before the description is
                // returned.
                ENTITY.ask_description_o_t ent_description_o = new ENTITY.ask_description_o_t(true);
                string description;
                ERROR.code_t errCode = ENTITY.ask_description(this.Tag,&ent_description_o,out description);
                PKException.TryCreate(errCode);
                return description;
            }
        }
        
        public unsafe int Identifier
        {
            get
            {
                int identifier;
                ERROR.code_t errCode = ENTITY.ask_identifier((ENTITY_t)this.Tag, &identifier);
                PKException.TryCreate(errCode);
                return identifier;
            }
        }
        
        /// <summary>
        /// The kernel allocates the group buffer. Passing true to Group.GetArrayFromPtr wraps the n
        /// tags and then frees that buffer, so the caller owns only the managed array. If n is
        /// zero, the result is an empty array.
        /// </summary>
        public unsafe Group[] OwningGroups
        {
            get
            {
                int n;
                GROUP_t* groups;
                ERROR.code_t errCode = ENTITY.ask_owning_groups((ENTITY_t)this.Tag,&n, &groups);
                PKException.TryCreate(errCode);
                return Group.GetArrayFromPtr(groups, n, true);
            }
        }
        
        /// <summary>
        /// The implicit PARTITION_t operator does the cast, so a null partition tag comes back as
        /// null.
        /// </summary>
        public unsafe Partition Partition
        {
            get
            {
                PARTITION_t partition;
                ERROR.code_t errCode = ENTITY.ask_partition((ENTITY_t)this.Tag, &partition);
                PKException.TryCreate(errCode);
                return (Partition) partition;
            }
        }
        
        /// <summary>
        /// The getter and the setter each make one kernel call. The setter passes the address of
        /// its value parameter, so the kernel sees the integer that was assigned.
        /// </summary>
        public unsafe int UserField
        {
            get
            {
                int userField;
                ERROR.code_t errCode = ENTITY.ask_user_field((ENTITY_t)this.Tag, &userField);
                PKException.TryCreate(errCode);
                return userField;
            }
            set
            {
                ERROR.code_t errCode = ENTITY.set_user_field((ENTITY_t)this.Tag, &value);
                PKException.TryCreate(errCode);
            }
        }
        #endregion
        
        #region Constructor & Else.
        
		/// <summary>
		/// Tags are not checked here. Whether a tag is really an entity only shows up when a kernel
		/// call on it fails.
		/// </summary>
		protected internal Entity(int entity) : base(entity) {}
        
        /// <summary>
        /// The result goes through Entity's own implicit operator. A copy of a Point therefore
        /// comes back as a plain Entity wrapper with the new tag, and under PKObject.Equals it
        /// never equals a Point wrapper of that tag.
        /// </summary>
        public unsafe Entity Copy()
        {
            ENTITY_t copy;
            ERROR.code_t errCode = ENTITY.copy((ENTITY_t)this.Tag, &copy);
            PKException.TryCreate(errCode);
            return (Entity)copy;
        }

        /// <summary>
        /// Determines whether the tag it refers to is of entity type.
        /// </summary>
        /// <param name="mayBeEntity">May be entity.</param>
        public static unsafe bool IsEntity(PKObject mayBeEntity)
        {
            // Because the method is static and takes any PKObject, it can test wrappers such as
            // Partition or Mark that are not Entity subclasses.
            LOGICAL_t isEntity;
            ERROR.code_t errCode = ENTITY.@is(mayBeEntity.Tag, &isEntity);
            PKException.TryCreate(errCode);
            return (bool)isEntity;
        }

        /// <summary>
        /// Each Is* property asks the kernel on every read.
        /// </summary>
        public unsafe bool IsCurve
        {
            get
            {
                LOGICAL_t isCurve;
                ERROR.code_t errCode = ENTITY.is_curve((ENTITY_t)this.Tag, &isCurve);
                PKException.TryCreate(errCode);
                return (bool)isCurve;
            }
        }
        
        public unsafe bool IsGeom
        {
            get
            {
                LOGICAL_t isGeom;
                ERROR.code_t errCode = ENTITY.is_geom((ENTITY_t)this.Tag, &isGeom);
                PKException.TryCreate(errCode);
                return (bool) isGeom;
            }
        }
        
        public unsafe bool IsPart
        {
            get
            {
                LOGICAL_t isPart;
                ERROR.code_t errCode = ENTITY.is_part((ENTITY_t)this.Tag, &isPart);
                PKException.TryCreate(errCode);
                return (bool)isPart;
            }
        }
        
        public unsafe bool IsSurface
        {
            get
            {
                LOGICAL_t isSurface;
                ERROR.code_t errCode = ENTITY.is_surf((ENTITY_t)this.Tag, &isSurface);
                PKException.TryCreate(errCode);
                return (bool)isSurface;
            }
        }
        
        public unsafe bool IsTopol
        {
            get
            {
                LOGICAL_t isTopol;
                ERROR.code_t errCode = ENTITY.is_topol((ENTITY_t)this.Tag, &isTopol);
                PKException.TryCreate(errCode);
                return (bool)isTopol;
            }
        }

        public static implicit operator Entity(ENTITY_t psEntity)
        {
            // A null tag maps to null, and every other tag gets a base Entity wrapper whatever its
            // kernel class.
            return psEntity != ENTITY_t.@null ? new Entity(psEntity) : null;
        }
        public static implicit operator ENTITY_t(Entity entity)
        {
            return entity != null ? new ENTITY_t(entity.Tag) : ENTITY_t.@null;
        }
        
        /// <summary>
        /// Every element is converted through the implicit ENTITY_t operator, so null tags in the
        /// buffer become null slots in the array. The buffer is freed only when isFree is set, and
        /// only after the loop.
        /// </summary>
        public static unsafe Entity[] GetArrayFromPtr(ENTITY_t* ptr, int length, bool isFree = false)
        {
            var array = new Entity[length];
            for (int i = 0; i < length; i++) array[i] = (Entity)ptr[i];
            if(isFree)
            {
                var errorCode = MEMORY.free(ptr);
                PKException.TryCreate(errorCode);
            }
            return array;
        }
        public static unsafe Entity[] GetArrayFromArrayPtr(ENTITY.array_t ptr, bool isFree = false)
        {
            return GetArrayFromPtr(ptr.array, ptr.length, isFree);
        }
        
        /// <summary>
        /// The length of the returned struct is taken from the managed array, and GetPtrFromArray
        /// supplies the pointer.
        /// </summary>
        public static unsafe ENTITY.array_t GetArrayPtrFromArray(Entity[] array)
        {
            var ptr = GetPtrFromArray(array);
            return new ENTITY.array_t(ptr, array.Length);
        }
        
        #endregion
	}
}
