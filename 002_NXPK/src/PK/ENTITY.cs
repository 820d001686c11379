/*
 * Exposes pskernel.dll entity calls to C#: attribute queries and checks, class and kind tests,
 * identifiers, groups, partitions, user fields, copying with optional tracking, and deletion.
 * Option structs carry an o_t_version field that their constructors set to 1, and each is passed
 * by pointer. Every call returns an ERROR.code_t, with results delivered through pointer
 * arguments. ask_description is the one call with a managed wrapper, which turns the native text
 * into a .NET string and then releases the native buffer through MEMORY.free.
 */
using System.Runtime.InteropServices;

using NXOpen;
using NXOpen.Utilities;

namespace PK
{
	public class ENTITY
	{
		/// <summary>
		/// Sequential pointer-and-length pair for handing arrays of ENTITY_t handles to native
		/// code; the struct has no logic to allocate or release the memory it points at.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct array_t
		{
			public unsafe array_t(ENTITY_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
			public unsafe ENTITY_t* array;
			public int length;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct check_attribs_o_t
		{
			public check_attribs_o_t(LOGICAL_t return_faults, LOGICAL_t check_sub)
			{
				// o_t_version is set to 1 ahead of the flags; a value made with default() would
				// leave it at 0.
				o_t_version = 1;
				this.return_faults = return_faults;
				this.check_sub = check_sub;
			}
			/// <summary>
			/// The bool is never read; it only gives a separate constructor that fills defaults,
			/// here both flags true.
			/// </summary>
			public check_attribs_o_t(bool dummy) : this(LOGICAL_t.@true, LOGICAL_t.@true) {}
			public int o_t_version;
			public LOGICAL_t return_faults;
			public LOGICAL_t check_sub;
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct copy_o_t
		{
			public copy_o_t(LOGICAL_t want_user_fields, LOGICAL_t want_attribs, LOGICAL_t want_groups, LOGICAL_t want_tracking, CLASS.array_t track_classes)
			{
				o_t_version = 1;
				this.want_user_fields = want_user_fields;
				this.want_attribs = want_attribs;
				this.want_groups = want_groups;
				this.want_tracking = want_tracking;
				this.track_classes = track_classes;
			}
			/// <summary>
			/// Defaults: all four want_ flags false and track_classes empty, meaning a null CLASS_t
			/// pointer with length 0.
			/// </summary>
			public unsafe copy_o_t(bool dummy) : this(LOGICAL_t.@false, LOGICAL_t.@false, LOGICAL_t.@false, LOGICAL_t.@false, new CLASS.array_t((CLASS_t*)0, 0)) {}
			public int o_t_version;
			public LOGICAL_t want_user_fields;
			public LOGICAL_t want_attribs;
			public LOGICAL_t want_groups;
			public LOGICAL_t want_tracking;
			public CLASS.array_t track_classes;
		}
		/// <summary>
		/// The values are explicit and must match the native codes; changing any of them changes
		/// how track_record_r_t.track is read.
		/// </summary>
		public enum track_t
		{
			delete_c = 24230,
			merge_c = 24231,
			create_c = 24232,
			split_c = 24233,
			derive_c = 24234
		}
		[StructLayout(LayoutKind.Sequential)]
		public struct ask_description_o_t
		{
			/// <summary>
			/// This struct has only the version field, so the ignored bool just sets o_t_version to
			/// 1.
			/// </summary>
			public ask_description_o_t(bool dummy)
			{
				o_t_version = 1;
			}
			public int o_t_version;
		}
		/// <summary>
		/// One tracking entry: a track_t kind plus raw pointers to original entity ints, original
		/// classes and product handles, with the counts n_original_entities and n_product_entities.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct track_record_r_t
		{
			public unsafe track_record_r_t(ENTITY.track_t track, int n_original_entities, int* original_entities, CLASS_t* original_classes, int n_product_entities, ENTITY_t* product_entities)
			{
				this.track = track;
				this.n_original_entities = n_original_entities;
				this.original_entities = original_entities;
				this.original_classes = original_classes;
				this.n_product_entities = n_product_entities;
				this.product_entities = product_entities;
			}
			public ENTITY.track_t track;
			public int n_original_entities;
			public unsafe int* original_entities;
			public unsafe CLASS_t* original_classes;
			public int n_product_entities;
			public unsafe ENTITY_t* product_entities;
		}
		/// <summary>
		/// Top-level tracking data: n_track_records, a pointer to track_record_r_t entries, and
		/// three more raw pointers. copy_2 takes a pointer to this type as its tracking argument,
		/// and track_r_f takes the same type.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct track_r_t
		{
			public unsafe track_r_t(int n_track_records, ENTITY.track_record_r_t* track_records, int* internal_origs, CLASS_t* internal_classes, int* internal_prods)
			{
				this.n_track_records = n_track_records;
				this.track_records = track_records;
				this.internal_origs = internal_origs;
				this.internal_classes = internal_classes;
				this.internal_prods = internal_prods;
			}
			public int n_track_records;
			public unsafe ENTITY.track_record_r_t* track_records;
			public unsafe int* internal_origs;
			public unsafe CLASS_t* internal_classes;
			public unsafe int* internal_prods;
		}
		/// <summary>
		/// Takes the addresses of an int and an ATTRIB_t pointer for the count and array result,
		/// the same pattern used by ask_owning_groups and check_attribs.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_attribs", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_attribs(ENTITY_t entity, ATTDEF_t attdef, int* n_attribs, ATTRIB_t** attribs);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_class", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_class(ENTITY_t entity, CLASS_t* @class);
		/// <summary>
		/// Raw overload that returns the description as a byte pointer; unlike the string wrapper
		/// below, it copies and frees nothing.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_description", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_description(int tag, ENTITY.ask_description_o_t* options, byte** description);
		/// <summary>
		/// Same native entry point declared with sbyte**, which the wrapper uses because new string
		/// accepts an sbyte pointer.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_description", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t _ask_description(int tag, ENTITY.ask_description_o_t* options, sbyte** description);
		/// <summary>
		/// On any native error, description stays empty and nothing is freed. On success, the text
		/// is copied before the buffer is freed, so the string stays valid afterwards.
		/// </summary>
		public unsafe static ERROR.code_t ask_description(int tag, ENTITY.ask_description_o_t* options, out string description)
		{
			description = "";
			sbyte* pdescription;
			ERROR.code_t stat;
			stat = _ask_description(tag, options, &pdescription);
			if( stat == ERROR.code_t.no_errors )
			{
				// Copies bytes up to the first zero into a managed string; this must happen before
				// MEMORY.free below.
				description = new string(pdescription);
				ERROR.code_t memory_stat = MEMORY.free(pdescription);
				// A failed free is returned in place of no_errors, even though description has
				// already been set.
				if( memory_stat != ERROR.code_t.no_errors) { return memory_stat; }
			}
			return stat;
		}
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_first_attrib", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_first_attrib(ENTITY_t entity, ATTDEF_t attdef, ATTRIB_t* attrib);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_identifier", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_identifier(ENTITY_t entity, int* identifier);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_owning_groups", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_owning_groups(ENTITY_t entity, int* n_groups, GROUP_t** groups);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_partition", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_partition(ENTITY_t entity, PARTITION_t* partition);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_ask_user_field", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t ask_user_field(ENTITY_t entity, int* user_field);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_check_attribs", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t check_attribs(ENTITY_t entity, ATTDEF_t attdef, ENTITY.check_attribs_o_t* options, int* n_faults, check_fault_t** faults);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_copy", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t copy(ENTITY_t entity, ENTITY_t* entity_copy);
		/// <summary>
		/// Unlike copy, this call takes copy_o_t options and a track_r_t pointer. Build the options
		/// with copy_o_t(false) or the full constructor so that o_t_version is 1.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_copy_2", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t copy_2(ENTITY_t entity, ENTITY.copy_o_t* options, ENTITY_t* entity_copy, ENTITY.track_r_t* tracking);
		/// <summary>
		/// Takes a count and a pointer to that many handles, so several entities can be deleted in
		/// one call.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_delete", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t delete(int n_entities, ENTITY_t* entities);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_delete_attribs", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t delete_attribs(ENTITY_t entity, ATTDEF_t attdef, int* n_deleted);
		/// <summary>
		/// Takes a plain int rather than ENTITY_t, so any integer can be tested.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t @is(int may_be_entity, LOGICAL_t* is_entity);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is_curve", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_curve(ENTITY_t entity, LOGICAL_t* is_curve);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is_geom", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_geom(ENTITY_t entity, LOGICAL_t* is_geom);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is_part", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_part(ENTITY_t entity, LOGICAL_t* is_part);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is_surf", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_surf(ENTITY_t entity, LOGICAL_t* is_surf);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_is_topol", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t is_topol(ENTITY_t entity, LOGICAL_t* is_topol);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_may_own_attdef", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t may_own_attdef(ENTITY_t entity, ATTDEF_t attdef, LOGICAL_t* whether);
		/// <summary>
		/// The user field is passed by pointer here, matching the int* of ask_user_field.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_set_user_field", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t set_user_field(ENTITY_t entity, int* user_field);
		[DllImport("pskernel.dll", EntryPoint = "PK_ENTITY_track_r_f", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Ansi)]
		public unsafe static extern ERROR.code_t track_r_f(ENTITY.track_r_t* tracking);
	}
}
