/*
 * Declares the managed side of the partition calls in the native pskernel.dll library: option
 * structs that mirror native option records, enums whose integer values cross the boundary
 * unchanged, and DllImport entry points that return an ERROR.code_t status. A caller builds an
 * options value, usually through its bool constructor to get the defaults and the version stamp,
 * takes its address, and passes it to the matching extern. Option records that carry a callback
 * have a _v twin that holds it as a raw function pointer, and the receive externs and
 * receive_deltas_2 take those _v forms; make_pmark_2 also takes a _v twin, which holds no
 * callback. Handles such as PARTITION_t and PMARK_t come back through out-pointers, and lists come
 * back as a count plus a pointer to an array.
 */
namespace PK
{
  /// <summary>
  /// Acts only as a container: it declares no fields and no instance methods, just nested types and
  /// static externs.
  /// </summary>
  public class PARTITION
  {
    /// <summary>
    /// Enums here have explicit starting values, and each later member is one more than the one
    /// before, so copy_deltas_t.all_c is 23311 and curr_c is 23313. These integers go to the native
    /// side as they are, so inserting or reordering members changes what is sent.
    /// </summary>
    public enum copy_deltas_t
    {
      none_c=23310,
      all_c, 
      main_c, 
      curr_c
    }
    /// <summary>
    /// Values run 18240, 18241 and 18242 for no_c, later_c and yes_c. receive_o_t.receive_deltas
    /// holds one of them, and the default options pick no_c.
    /// </summary>
    public enum rcv_deltas_t
    {
      no_c=18240,
      later_c, 
      yes_c
    }
    /// <summary>
    /// Passed by value to set_type and written through a pointer by ask_type; standard_c is 23510
    /// and light_c is 23511.
    /// </summary>
    public enum type_t
    {
      standard_c=23510, 
      light_c
    }
    /// <summary>
    /// Shares the member names none_c, all_c and main_c with copy_deltas_t but has its own range,
    /// 18230 to 18233. The two are separate types, so a value of one cannot be passed where the
    /// other is expected without a cast.
    /// </summary>
    public enum xmt_deltas_t
    {
      none_c=18230,
      all_c, 
      main_c, 
      later_c
    }
    /// <summary>
    /// Each option struct starts with o_t_version, which its constructors fill. A struct made with
    /// new T() or default(T) instead has version 0 and every enum field 0, which matches no
    /// declared member, so the bool constructor is the way to get a filled record.
    /// </summary>
    public struct advance_pmark_o_t
    {
      public int o_t_version;
      /// <summary>
      /// The bool argument is ignored; it only gives the struct a constructor that sets the version
      /// to 1, the struct's only field.
      /// </summary>
      public advance_pmark_o_t (bool dummy)
      {
        this.o_t_version = 1;
      }
      
    }
    /// <summary>
    /// Options for copy; the new partition comes back through the partition_copy out-pointer.
    /// </summary>
    public struct copy_o_t
    {
      public int o_t_version;
      public copy_deltas_t copy_deltas;
      public copy_o_t (copy_deltas_t copy_deltas)
      {
        this.o_t_version = 1;
        this.copy_deltas = copy_deltas;
      }
      /// <summary>
      /// Default record: chains to the main constructor with none_c, which is 23310.
      /// </summary>
      public copy_o_t (bool dummy) : this (copy_deltas_t.none_c)
      {
      }
      
    }
    public struct delete_o_t
    {
      public int o_t_version;
      /// <summary>
      /// The default constructor sets this flag to false.
      /// </summary>
      public LOGICAL_t delete_non_empty;
      public delete_o_t (LOGICAL_t delete_non_empty)
      {
        this.o_t_version = 1;
        this.delete_non_empty = delete_non_empty;
      }
      /// <summary>
      /// Default record with delete_non_empty false and version 1.
      /// </summary>
      public delete_o_t (bool dummy) : this (LOGICAL_t.@false)
      {
      }
      
    }
    /// <summary>
    /// Options for a partition mark. make_pmark_2 takes the field-for-field copy in make_pmark_o_v
    /// rather than this struct.
    /// </summary>
    public struct make_pmark_o_t
    {
      public int o_t_version;
      /// <summary>
      /// The five want_ flags and the three class arrays are copied unchanged into make_pmark_o_v
      /// and reach the native call through it.
      /// </summary>
      public LOGICAL_t want_attrib_mod;
      public LOGICAL_t want_new_entities;
      public LOGICAL_t want_mod_entities;
      public LOGICAL_t want_del_entities;
      public LOGICAL_t want_logged_mod;
      public CLASS.array_t new_entities_classes;
      public CLASS.array_t mod_entities_classes;
      public CLASS.array_t del_entities_classes;
      public make_pmark_o_t 
      (
        LOGICAL_t want_attrib_mod,
        LOGICAL_t want_new_entities,
        LOGICAL_t want_mod_entities,
        LOGICAL_t want_del_entities,
        LOGICAL_t want_logged_mod,
        CLASS.array_t new_entities_classes,
        CLASS.array_t mod_entities_classes,
        CLASS.array_t del_entities_classes
      )
      {
        // Each record has its own version stamp: 2 here, and 1, 3, 5 or 8 in the other records.
        this.o_t_version = 2;
        this.want_attrib_mod = want_attrib_mod;
        this.want_new_entities = want_new_entities;
        this.want_mod_entities = want_mod_entities;
        this.want_del_entities = want_del_entities;
        this.want_logged_mod = want_logged_mod;
        this.new_entities_classes = new_entities_classes;
        this.mod_entities_classes = mod_entities_classes;
        this.del_entities_classes = del_entities_classes;
      }
      /// <summary>
      /// Default record: the first four flags true, want_logged_mod false, and each class array
      /// built as new CLASS.array_t(null, 0). make_pmark_o_v(bool) repeats these arguments, so a
      /// change must be made in both.
      /// </summary>
      public unsafe make_pmark_o_t (bool dummy) : this (LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@false, new CLASS.array_t(null, 0), new CLASS.array_t(null, 0), new CLASS.array_t(null, 0))
      {
      }
      
    }
    /// <summary>
    /// Same fields in the same order as make_pmark_o_t. Its constructor and implicit operator copy
    /// every field, so a value moves between the two forms with nothing lost.
    /// </summary>
    public struct make_pmark_o_v
    {
      public int o_t_version;
      public LOGICAL_t want_attrib_mod;
      public LOGICAL_t want_new_entities;
      public LOGICAL_t want_mod_entities;
      public LOGICAL_t want_del_entities;
      public LOGICAL_t want_logged_mod;
      public CLASS.array_t new_entities_classes;
      public CLASS.array_t mod_entities_classes;
      public CLASS.array_t del_entities_classes;
      /// <summary>
      /// Copies every field, o_t_version included, so a record built with the make_pmark_o_t
      /// constructor keeps version 2.
      /// </summary>
      public make_pmark_o_v(make_pmark_o_t arg)
      {
        this.o_t_version = arg.o_t_version;
        this.want_attrib_mod = arg.want_attrib_mod;
        this.want_new_entities = arg.want_new_entities;
        this.want_mod_entities = arg.want_mod_entities;
        this.want_del_entities = arg.want_del_entities;
        this.want_logged_mod = arg.want_logged_mod;
        this.new_entities_classes = arg.new_entities_classes;
        this.mod_entities_classes = arg.mod_entities_classes;
        this.del_entities_classes = arg.del_entities_classes;
      }
      /// <summary>
      /// Builds the default make_pmark_o_t inline with the same arguments as that struct's bool
      /// constructor, then copies it.
      /// </summary>
      public unsafe make_pmark_o_v (bool dummy) : this (new make_pmark_o_t(LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@true, LOGICAL_t.@false, new CLASS.array_t(null, 0), new CLASS.array_t(null, 0), new CLASS.array_t(null, 0)))
      {
      }
      
      /// <summary>
      /// res is declared without an initial value, so C# accepts the return only once every field
      /// is assigned. Adding a field to the struct without copying it here fails to compile.
      /// </summary>
      public static implicit operator make_pmark_o_t (make_pmark_o_v arg)
      {
        make_pmark_o_t res;
        res.o_t_version = arg.o_t_version;
        res.want_attrib_mod = arg.want_attrib_mod;
        res.want_new_entities = arg.want_new_entities;
        res.want_mod_entities = arg.want_mod_entities;
        res.want_del_entities = arg.want_del_entities;
        res.want_logged_mod = arg.want_logged_mod;
        res.new_entities_classes = arg.new_entities_classes;
        res.mod_entities_classes = arg.mod_entities_classes;
        res.del_entities_classes = arg.del_entities_classes;
        return res;
      }
      
    }
    /// <summary>
    /// Options for merge; it holds only the version stamp, set to 1 by the bool constructor.
    /// </summary>
    public struct merge_o_t
    {
      public int o_t_version;
      public merge_o_t (bool dummy)
      {
        this.o_t_version = 1;
      }
      
    }
    /// <summary>
    /// Managed form of the receive_deltas_2 options. Because attdef_callback is a delegate,
    /// receive_deltas_2 takes receive_deltas_o_v, which holds the callback as a pointer.
    /// </summary>
    public struct receive_deltas_o_t
    {
      public int o_t_version;
      /// <summary>
      /// May be null; the conversion to receive_deltas_o_v turns null into IntPtr.Zero.
      /// </summary>
      public ATTDEF.name_cb_f_t attdef_callback;
      public POINTER_t attdef_context;
      public ATTDEF.cb_on_t attdef_callback_on;
      public PMARK.new_at_mark_t new_at_mark;
      public receive_compound_t receive_compound;
      public receive_deltas_o_t 
      (
        ATTDEF.name_cb_f_t attdef_callback,
        POINTER_t attdef_context,
        ATTDEF.cb_on_t attdef_callback_on,
        PMARK.new_at_mark_t new_at_mark,
        receive_compound_t receive_compound
      )
      {
        this.o_t_version = 3;
        this.attdef_callback = attdef_callback;
        this.attdef_context = attdef_context;
        this.attdef_callback_on = attdef_callback_on;
        this.new_at_mark = new_at_mark;
        this.receive_compound = receive_compound;
      }
      /// <summary>
      /// Default record: no callback, a null context, mismatch_c, at_current_mark_c and fail_c.
      /// (POINTER_t)(void*)null makes the context a null pointer value, which needs unsafe.
      /// receive_deltas_o_v(bool) repeats these values.
      /// </summary>
      public unsafe receive_deltas_o_t (bool dummy) : this (null, (POINTER_t)(void*)null, ATTDEF.cb_on_t.mismatch_c, PMARK.new_at_mark_t.at_current_mark_c, receive_compound_t.fail_c)
      {
      }
      
    }
    /// <summary>
    /// A struct with a delegate field cannot be addressed by an unmanaged pointer, so this twin
    /// replaces the delegate with an IntPtr; every other field matches receive_deltas_o_t.
    /// </summary>
    public struct receive_deltas_o_v
    {
      public int o_t_version;
      public System.IntPtr attdef_callback;
      public POINTER_t attdef_context;
      public ATTDEF.cb_on_t attdef_callback_on;
      public PMARK.new_at_mark_t new_at_mark;
      public receive_compound_t receive_compound;
      /// <summary>
      /// Copies each field. A null delegate becomes IntPtr.Zero; any other delegate goes through
      /// Marshal.GetFunctionPointerForDelegate to get a pointer the native side can call.
      /// </summary>
      public receive_deltas_o_v(receive_deltas_o_t arg)
      {
        this.o_t_version = arg.o_t_version;
        // The function pointer does not keep the delegate alive, so the caller must keep a
        // reference to the delegate in arg for as long as the native side may call it.
        this.attdef_callback = (arg.attdef_callback==null) ? System.IntPtr.Zero : System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(arg.attdef_callback);
        this.attdef_context = arg.attdef_context;
        this.attdef_callback_on = arg.attdef_callback_on;
        this.new_at_mark = arg.new_at_mark;
        this.receive_compound = arg.receive_compound;
      }
      /// <summary>
      /// Same defaults as receive_deltas_o_t(bool), converted through the copying constructor, so
      /// attdef_callback ends up IntPtr.Zero.
      /// </summary>
      public unsafe receive_deltas_o_v (bool dummy) : this (new receive_deltas_o_t(null, (POINTER_t)(void*)null, ATTDEF.cb_on_t.mismatch_c, PMARK.new_at_mark_t.at_current_mark_c, receive_compound_t.fail_c))
      {
      }
      
      /// <summary>
      /// Turns the pointer form back into the delegate form. IntPtr.Zero gives null; any other
      /// value is wrapped by Marshal.GetDelegateForFunctionPointer as an ATTDEF.name_cb_f_t.
      /// </summary>
      public static implicit operator receive_deltas_o_t (receive_deltas_o_v arg)
      {
        // Because res starts from default, a field left unassigned below would read as zero
        // instead of failing to compile, unlike the operator in make_pmark_o_v.
        receive_deltas_o_t res= default (receive_deltas_o_t);
        res.o_t_version = arg.o_t_version;
        if (arg.attdef_callback == System.IntPtr.Zero) {
          res.attdef_callback = null;
        }
        else 
        {
          res.attdef_callback = null;
          res.attdef_callback = (ATTDEF.name_cb_f_t)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer (arg.attdef_callback, typeof(ATTDEF.name_cb_f_t));
        }
        res.attdef_context = arg.attdef_context;
        res.attdef_callback_on = arg.attdef_callback_on;
        res.new_at_mark = arg.new_at_mark;
        res.receive_compound = arg.receive_compound;
        return res;
      }
      
    }
    /// <summary>
    /// Managed form of the receive options. Like receive_deltas_o_t it carries a delegate, and it
    /// also holds a raw MEMORY.block_t pointer; the receive externs accept only receive_o_v.
    /// </summary>
    public struct receive_o_t
    {
      public int o_t_version;
      public transmit_format_t transmit_format;
      public LOGICAL_t receive_user_fields;
      public rcv_deltas_t receive_deltas;
      public LOGICAL_t receive_prev_version_deltas;
      public ATTDEF.name_cb_f_t attdef_callback;
      public POINTER_t attdef_context;
      public ATTDEF.cb_on_t attdef_callback_on;
      /// <summary>
      /// Only the address is stored. Both forms copy it unchanged, and the defaults leave it null.
      /// </summary>
      public unsafe MEMORY.block_t* deltas_block;
      public LOGICAL_t receive_all_attdefs;
      public LOGICAL_t allow_missing_deltas;
      public receive_compound_t receive_compound;
      public unsafe receive_o_t 
      (
        transmit_format_t transmit_format,
        LOGICAL_t receive_user_fields,
        rcv_deltas_t receive_deltas,
        LOGICAL_t receive_prev_version_deltas,
        ATTDEF.name_cb_f_t attdef_callback,
        POINTER_t attdef_context,
        ATTDEF.cb_on_t attdef_callback_on,
        MEMORY.block_t* deltas_block,
        LOGICAL_t receive_all_attdefs,
        LOGICAL_t allow_missing_deltas,
        receive_compound_t receive_compound
      )
      {
        // Version 8, the highest stamp in this class.
        this.o_t_version = 8;
        this.transmit_format = transmit_format;
        this.receive_user_fields = receive_user_fields;
        this.receive_deltas = receive_deltas;
        this.receive_prev_version_deltas = receive_prev_version_deltas;
        this.attdef_callback = attdef_callback;
        this.attdef_context = attdef_context;
        this.attdef_callback_on = attdef_callback_on;
        this.deltas_block = deltas_block;
        this.receive_all_attdefs = receive_all_attdefs;
        this.allow_missing_deltas = allow_missing_deltas;
        this.receive_compound = receive_compound;
      }
      /// <summary>
      /// Defaults: neutral_c format, no user fields, no_c deltas, no previous-version deltas, no
      /// callback, null context, mismatch_c, null deltas block, receive_all_attdefs true,
      /// allow_missing_deltas false and split_c. receive_o_v(bool) repeats them, so a change must
      /// be made in both.
      /// </summary>
      public unsafe receive_o_t (bool dummy) : this (transmit_format_t.neutral_c, LOGICAL_t.@false, rcv_deltas_t.no_c, LOGICAL_t.@false, null, (POINTER_t)(void*)null, ATTDEF.cb_on_t.mismatch_c, null, LOGICAL_t.@true, LOGICAL_t.@false, receive_compound_t.split_c)
      {
      }
      
    }
    /// <summary>
    /// Marked unsafe at type level because deltas_block is a pointer field. With the delegate held
    /// as an IntPtr, the struct can be taken by pointer, as the receive externs do.
    /// </summary>
    public unsafe struct receive_o_v
    {
      public int o_t_version;
      public transmit_format_t transmit_format;
      public LOGICAL_t receive_user_fields;
      public rcv_deltas_t receive_deltas;
      public LOGICAL_t receive_prev_version_deltas;
      public System.IntPtr attdef_callback;
      public POINTER_t attdef_context;
      public ATTDEF.cb_on_t attdef_callback_on;
      public MEMORY.block_t* deltas_block;
      public LOGICAL_t receive_all_attdefs;
      public LOGICAL_t allow_missing_deltas;
      public receive_compound_t receive_compound;
      /// <summary>
      /// Copies each field. Only attdef_callback is converted; the deltas_block pointer passes
      /// through as is.
      /// </summary>
      public unsafe receive_o_v(receive_o_t arg)
      {
        this.o_t_version = arg.o_t_version;
        this.transmit_format = arg.transmit_format;
        this.receive_user_fields = arg.receive_user_fields;
        this.receive_deltas = arg.receive_deltas;
        this.receive_prev_version_deltas = arg.receive_prev_version_deltas;
        // Same lifetime rule as in receive_deltas_o_v: keep a reference to the delegate while the
        // native side may call this pointer.
        this.attdef_callback = (arg.attdef_callback==null) ? System.IntPtr.Zero : System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(arg.attdef_callback);
        this.attdef_context = arg.attdef_context;
        this.attdef_callback_on = arg.attdef_callback_on;
        this.deltas_block = arg.deltas_block;
        this.receive_all_attdefs = arg.receive_all_attdefs;
        this.allow_missing_deltas = arg.allow_missing_deltas;
        this.receive_compound = arg.receive_compound;
      }
      public unsafe receive_o_v (bool dummy) : this (new receive_o_t(transmit_format_t.neutral_c, LOGICAL_t.@false, rcv_deltas_t.no_c, LOGICAL_t.@false, null, (POINTER_t)(void*)null, ATTDEF.cb_on_t.mismatch_c, null, LOGICAL_t.@true, LOGICAL_t.@false, receive_compound_t.split_c))
      {
      }
      
      /// <summary>
      /// Inverse of the constructor. IntPtr.Zero yields a null delegate, and any other pointer is
      /// wrapped with GetDelegateForFunctionPointer; all other fields, deltas_block included, are
      /// copied.
      /// </summary>
      public static unsafe implicit operator receive_o_t (receive_o_v arg)
      {
        receive_o_t res= default (receive_o_t);
        res.o_t_version = arg.o_t_version;
        res.transmit_format = arg.transmit_format;
        res.receive_user_fields = arg.receive_user_fields;
        res.receive_deltas = arg.receive_deltas;
        res.receive_prev_version_deltas = arg.receive_prev_version_deltas;
        if (arg.attdef_callback == System.IntPtr.Zero) {
          res.attdef_callback = null;
        }
        else 
        {
          res.attdef_callback = null;
          res.attdef_callback = (ATTDEF.name_cb_f_t)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer (arg.attdef_callback, typeof(ATTDEF.name_cb_f_t));
        }
        res.attdef_context = arg.attdef_context;
        res.attdef_callback_on = arg.attdef_callback_on;
        res.deltas_block = arg.deltas_block;
        res.receive_all_attdefs = arg.receive_all_attdefs;
        res.allow_missing_deltas = arg.allow_missing_deltas;
        res.receive_compound = arg.receive_compound;
        return res;
      }
      
    }
    /// <summary>
    /// Options for transmit_delta: a delta mode and a PMARK.array_t of marks.
    /// </summary>
    public struct transmit_delta_o_t
    {
      public int o_t_version;
      public xmt_deltas_t transmit_deltas;
      public PMARK.array_t pmarks;
      public transmit_delta_o_t 
      (
        xmt_deltas_t transmit_deltas,
        PMARK.array_t pmarks
      )
      {
        this.o_t_version = 2;
        this.transmit_deltas = transmit_deltas;
        this.pmarks = pmarks;
      }
      /// <summary>
      /// Default record: all_c, which here is 18231, with an empty pmark array and version 2.
      /// </summary>
      public unsafe transmit_delta_o_t (bool dummy) : this (xmt_deltas_t.all_c, new PMARK.array_t(null, 0))
      {
      }
      
    }
    /// <summary>
    /// Options for the transmit entry points. Unlike the receive options it holds no delegate, so
    /// the externs take this _t form by pointer directly.
    /// </summary>
    public struct transmit_o_t
    {
      public int o_t_version;
      public transmit_format_t transmit_format;
      public LOGICAL_t transmit_user_fields;
      public xmt_deltas_t transmit_deltas;
      public int transmit_version;
      public LOGICAL_t transmit_all_attdefs;
      public PMARK.array_t pmarks;
      /// <summary>
      /// Passed through unchanged; the default sets it to a null pointer.
      /// </summary>
      public POINTER_t transmit_indexed_context;
      public transmit_o_t 
      (
        transmit_format_t transmit_format,
        LOGICAL_t transmit_user_fields,
        xmt_deltas_t transmit_deltas,
        int transmit_version,
        LOGICAL_t transmit_all_attdefs,
        PMARK.array_t pmarks,
        POINTER_t transmit_indexed_context
      )
      {
        this.o_t_version = 5;
        this.transmit_format = transmit_format;
        this.transmit_user_fields = transmit_user_fields;
        this.transmit_deltas = transmit_deltas;
        this.transmit_version = transmit_version;
        this.transmit_all_attdefs = transmit_all_attdefs;
        this.pmarks = pmarks;
        this.transmit_indexed_context = transmit_indexed_context;
      }
      /// <summary>
      /// Defaults: neutral_c, user fields true, xmt_deltas_t.none_c (18230), transmit_version 0,
      /// all attdefs true, empty pmarks and a null context.
      /// </summary>
      public unsafe transmit_o_t (bool dummy) : this (transmit_format_t.neutral_c, LOGICAL_t.@true, xmt_deltas_t.none_c, 0, LOGICAL_t.@true, new PMARK.array_t(null, 0), (POINTER_t)(void*)null)
      {
      }
      
    }
    /// <summary>
    /// Each extern maps to the C entry point named in EntryPoint, uses Cdecl and returns an
    /// ERROR.code_t status. Results come back through pointer parameters, so callers pass the
    /// address of a local, for example PMARK_t pm; advance_pmark(p, &amp;opts, &amp;pm).
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_advance_pmark", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t advance_pmark(PK.PARTITION_t partition,advance_pmark_o_t* options,PK.PMARK_t* pmark);
    /// <summary>
    /// Lists come back as a count plus an array pointer. The native side writes n_appitems and sets
    /// *appitems, so the caller passes &amp;n and &amp;ptr and then reads ptr[0] to ptr[n-1].
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_appitems", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_appitems(PK.PARTITION_t partition,int* n_appitems,PK.APPITEM_t** appitems);
    /// <summary>
    /// Same count-plus-array pattern, with ASSEMBLY_t handles.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_assemblies", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_assemblies(PK.PARTITION_t partition,int* n_assemblies,PK.ASSEMBLY_t** assemblies);
    /// <summary>
    /// Same count-plus-array pattern, with BODY_t handles.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_bodies", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_bodies(PK.PARTITION_t partition,int* n_bodies,PK.BODY_t** bodies);
    /// <summary>
    /// Same count-plus-array pattern, with GEOM_t handles.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_geoms", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_geoms(PK.PARTITION_t partition,int* n_geoms,PK.GEOM_t** geoms);
    /// <summary>
    /// Returns a single handle through pmark.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_initial_pmark", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_initial_pmark(PK.PARTITION_t partition,PK.PMARK_t* pmark);
    /// <summary>
    /// Same count-plus-array pattern, but the elements are plain ints rather than a handle type.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_ki_lists", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_ki_lists(PK.PARTITION_t partition,int* n_lists,int** lists);
    /// <summary>
    /// Writes a mark handle and, through is_at_pmark, a LOGICAL_t flag.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_pmark", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_pmark(PK.PARTITION_t partition,PK.PMARK_t* pmark,PK.LOGICAL_t* is_at_pmark);
    /// <summary>
    /// The size comes back as an int byte count.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_pmark_size", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_pmark_size(PK.PARTITION_t partition,int* n_bytes);
    /// <summary>
    /// Same count-plus-array pattern, with PMARK_t handles.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_pmarks", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_pmarks(PK.PARTITION_t partition,int* n_pmarks,PK.PMARK_t** pmarks);
    /// <summary>
    /// Same count-plus-array pattern, with TRANSF_t handles.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_transfs", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_transfs(PK.PARTITION_t partition,int* n_transfs,PK.TRANSF_t** transfs);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_ask_type", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t ask_type(PK.PARTITION_t partition,PK.PARTITION.type_t* partition_type);
    /// <summary>
    /// copy_o_t holds no managed references, so it is passed by pointer as is.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_copy", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t copy(PK.PARTITION_t partition,copy_o_t* options,PK.PARTITION_t* partition_copy);
    /// <summary>
    /// Takes only an out-pointer and no options record.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_create_empty", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t create_empty(PK.PARTITION_t* partition);
    /// <summary>
    /// The options record carries delete_non_empty; the default sets it to false.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_delete", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t delete(PK.PARTITION_t partition,delete_o_t* options);
    /// <summary>
    /// Looks up a mark by an int identifier and returns the handle through pmark.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_find_pmark_by_id", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t find_pmark_by_id(PK.PARTITION_t partition,int identifier,PK.PMARK_t* pmark);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_is", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t @is(int may_be_partition,PK.LOGICAL_t* is_partition);
    /// <summary>
    /// Takes no options. make_pmark_2 below takes make_pmark_o_v and adds three count-plus-array
    /// outputs.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_make_pmark", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t make_pmark(PK.PARTITION_t partition,PK.PMARK_t* pmark);
    /// <summary>
    /// After the mark, three lists come back, each with its own count: new and modified entities as
    /// ENTITY_t arrays, and deleted ones as plain int arrays.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_make_pmark_2", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t make_pmark_2(PK.PARTITION_t partition,make_pmark_o_v* options,PK.PMARK_t* pmark,int* n_new,PK.ENTITY_t** new_entities,int* n_mod,PK.ENTITY_t** mod_entities,int* n_del,int** del_entities);
    /// <summary>
    /// Two overloads share PK_PARTITION_merge. This one lets the marshaller pass managed arrays,
    /// and the next takes raw pointers for callers that already hold fixed or native memory. Only
    /// pointers reach the native side, so each count must match its array length.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_merge", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t merge(int n_partitions,PK.PARTITION_t[] partitions,int n_pmarks,PK.PMARK_t[] pmarks,merge_o_t* options);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_merge", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t merge(int n_partitions,PK.PARTITION_t* partitions,int n_pmarks,PK.PMARK_t* pmarks,merge_o_t* options);
    /// <summary>
    /// The byte* overload takes a key already encoded as a null-terminated byte string. The next
    /// overload takes a string, which CharSet.Ansi marshals to the same form.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive(byte* key,receive_o_v* options,PK.PARTITION_t* partition);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive(string key,receive_o_v* options,PK.PARTITION_t* partition);
    /// <summary>
    /// Reads from a MEMORY.block_t passed by value instead of a key.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_b", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_b(PK.MEMORY.block_t block,receive_o_v* options,PK.PARTITION_t* partition);
    /// <summary>
    /// Takes only the partition. receive_deltas_2 adds a receive_deltas_o_v options record, which
    /// can carry a callback.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_deltas", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern PK.ERROR.code_t receive_deltas(PK.PARTITION_t partition);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_deltas_2", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe PK.ERROR.code_t receive_deltas_2(PK.PARTITION_t partition,receive_deltas_o_v* options);
    /// <summary>
    /// The _u variants take either a PK.UCHAR_t* or a string marshalled as LPWStr, a
    /// null-terminated UTF-16 string, instead of the Ansi form.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_u(PK.UCHAR_t* key,receive_o_v* options,PK.PARTITION_t* partition);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_u([System.Runtime.InteropServices.MarshalAs (System.Runtime.InteropServices.UnmanagedType.LPWStr)] string key,receive_o_v* options,PK.PARTITION_t* partition);
    /// <summary>
    /// Returns a SESSION.kernel_version_t for a key and a transmit_format_t, with the same byte*,
    /// string, block and _u forms as receive.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_version", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_version(byte* key,transmit_format_t transmit_format,PK.SESSION.kernel_version_t* version);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_version", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_version(string key,transmit_format_t transmit_format,PK.SESSION.kernel_version_t* version);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_version_b", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_version_b(PK.MEMORY.block_t block,transmit_format_t transmit_format,PK.SESSION.kernel_version_t* version);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_version_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_version_u(PK.UCHAR_t* key,transmit_format_t transmit_format,PK.SESSION.kernel_version_t* version);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_receive_version_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t receive_version_u([System.Runtime.InteropServices.MarshalAs (System.Runtime.InteropServices.UnmanagedType.LPWStr)] string key,transmit_format_t transmit_format,PK.SESSION.kernel_version_t* version);
    /// <summary>
    /// Takes the handle by value and returns only a status.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_set_current", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern PK.ERROR.code_t set_current(PK.PARTITION_t partition);
    /// <summary>
    /// Passes a type_t by value; the values are the same ones ask_type writes.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_set_type", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern PK.ERROR.code_t set_type(PK.PARTITION_t partition,PK.PARTITION.type_t partition_type);
    /// <summary>
    /// transmit mirrors receive, with byte* and Ansi string keys here and _b and _u forms below.
    /// All of them take transmit_o_t directly because it holds no delegate.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit(PK.PARTITION_t partition,byte* key,transmit_o_t* options);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit(PK.PARTITION_t partition,string key,transmit_o_t* options);
    /// <summary>
    /// Writes two MEMORY.block_t values through its pointer parameters, block and deltas, instead
    /// of using a key.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit_b", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit_b(PK.PARTITION_t partition,transmit_o_t* options,PK.MEMORY.block_t* block,PK.MEMORY.block_t* deltas);
    /// <summary>
    /// Takes a transmit_delta_o_t, whose default is all_c with an empty pmark list.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit_delta", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit_delta(PK.PARTITION_t partition,transmit_delta_o_t* options);
    /// <summary>
    /// UCHAR_t* and LPWStr string overloads, matching receive_u.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit_u(PK.PARTITION_t partition,PK.UCHAR_t* key,transmit_o_t* options);
    [System.Runtime.InteropServices.DllImport("pskernel.dll", EntryPoint="PK_PARTITION_transmit_u", CharSet=System.Runtime.InteropServices.CharSet.Ansi, CallingConvention=System.Runtime.InteropServices.CallingConvention.Cdecl)]
    public static extern unsafe ERROR.code_t transmit_u(PK.PARTITION_t partition,[System.Runtime.InteropServices.MarshalAs (System.Runtime.InteropServices.UnmanagedType.LPWStr)] string key,transmit_o_t* options);
  }
}
