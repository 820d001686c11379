/*
 * Wraps each kernel tag, an int, in its own struct type, so the compiler rejects a FACE_t where a
 * LOOP_t parameter is declared, yet each handle still has an int's layout when passed to native
 * code. Every handle converts implicitly to and from int and exposes @null, its default with tag
 * 0. Upward conversions form three families: topology under TOPOL_t, surfaces under SURF_t and
 * curves under CURVE_t. The surface and curve families also reach GEOM_t and ENTITY_t. TRANSF_t,
 * GROUP_t and ATTDEF_t reach only ENTITY_t, and MARK_t and MEMORY_t reach nothing. Going down a
 * family takes an explicit detour through int, which nothing checks.
 */
namespace PK
{
   /// <summary>
   /// Handles of the kernel entities that the other PK files name, each holding the entity's tag and
   /// widening, tag unchanged, to its supertypes.
   /// </summary>
   public struct TOPOL_t
   {
      /// <summary>
      /// Reads or replaces the tag; since the handle is a struct, setting it changes only this
      /// copy, not other handles built from the same tag.
      /// </summary>
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      /// <summary>
      /// Wraps any int without checking that a kernel entity of this class carries that tag.
      /// </summary>
      public TOPOL_t(int value) { this.value = value; }
      /// <summary>
      /// Lets a handle be used wherever an int is taken, and is the first step of a downward
      /// conversion: (FACE_t)(int)topol turns a TOPOL_t holding 57 into a FACE_t holding 57,
      /// whether or not entity 57 is a face.
      /// </summary>
      public static implicit operator int(TOPOL_t operand) { return operand.value; }
      /// <summary>
      /// Makes an int, such as a literal or the result of an int-returning call, directly
      /// assignable, e.g. TOPOL_t t = 57.
      /// </summary>
      public static implicit operator TOPOL_t(int operand) { return new TOPOL_t(operand); }
      public static readonly TOPOL_t @null = new TOPOL_t();
      /// <summary>
      /// Passes the tag unchanged to ENTITY_t's int constructor, so any topology handle can be
      /// supplied where an entity is asked for.
      /// </summary>
      public static implicit operator ENTITY_t(TOPOL_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Declares both TOPOL_t and ENTITY_t conversions directly because C# applies at most one
   /// user-defined implicit conversion, so INSTANCE_t to TOPOL_t to ENTITY_t would not chain on its
   /// own.
   /// </summary>
   public struct INSTANCE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public INSTANCE_t(int value) { this.value = value; }
      public static implicit operator int(INSTANCE_t operand) { return operand.value; }
      public static implicit operator INSTANCE_t(int operand) { return new INSTANCE_t(operand); }
      public static readonly INSTANCE_t @null = new INSTANCE_t();
      public static implicit operator TOPOL_t(INSTANCE_t operand) { return new TOPOL_t(operand.value); }
      public static implicit operator ENTITY_t(INSTANCE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Topology handle shaped like INSTANCE_t. Example: new FACE_t(57) passed to a TOPOL_t parameter
   /// arrives as TOPOL_t 57, and passed to an ENTITY_t parameter arrives as the ENTITY_t built from
   /// 57. Only the int moves; nothing about the entity is copied. SURF.ask_faces hands back arrays
   /// of this type.
   /// </summary>
   public struct FACE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public FACE_t(int value) { this.value = value; }
      public static implicit operator int(FACE_t operand) { return operand.value; }
      public static implicit operator FACE_t(int operand) { return new FACE_t(operand); }
      public static readonly FACE_t @null = new FACE_t();
      public static implicit operator TOPOL_t(FACE_t operand) { return new TOPOL_t(operand.value); }
      public static implicit operator ENTITY_t(FACE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Another topology handle. A LOOP_t cannot be assigned to FACE_t or any other sibling, because
   /// that would need two user-defined conversions through int.
   /// </summary>
   public struct LOOP_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public LOOP_t(int value) { this.value = value; }
      public static implicit operator int(LOOP_t operand) { return operand.value; }
      public static implicit operator LOOP_t(int operand) { return new LOOP_t(operand); }
      public static readonly LOOP_t @null = new LOOP_t();
      public static implicit operator TOPOL_t(LOOP_t operand) { return new TOPOL_t(operand.value); }
      public static implicit operator ENTITY_t(LOOP_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Topology handle with the same two widenings as FACE_t.
   /// </summary>
   public struct FIN_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public FIN_t(int value) { this.value = value; }
      public static implicit operator int(FIN_t operand) { return operand.value; }
      public static implicit operator FIN_t(int operand) { return new FIN_t(operand); }
      public static readonly FIN_t @null = new FIN_t();
      public static implicit operator TOPOL_t(FIN_t operand) { return new TOPOL_t(operand.value); }
      public static implicit operator ENTITY_t(FIN_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Last of the topology handles; POINT.ask_vertex writes one through its pointer.
   /// </summary>
   public struct VERTEX_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public VERTEX_t(int value) { this.value = value; }
      public static implicit operator int(VERTEX_t operand) { return operand.value; }
      public static implicit operator VERTEX_t(int operand) { return new VERTEX_t(operand); }
      public static readonly VERTEX_t @null = new VERTEX_t();
      public static implicit operator TOPOL_t(VERTEX_t operand) { return new TOPOL_t(operand.value); }
      public static implicit operator ENTITY_t(VERTEX_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Root of the geometry handles, standing beside TOPOL_t rather than under it. It reaches
   /// ENTITY_t but no topology type, and there is no way down to a surface or curve except through
   /// int.
   /// </summary>
   public struct GEOM_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public GEOM_t(int value) { this.value = value; }
      public static implicit operator int(GEOM_t operand) { return operand.value; }
      public static implicit operator GEOM_t(int operand) { return new GEOM_t(operand); }
      public static readonly GEOM_t @null = new GEOM_t();
      public static implicit operator ENTITY_t(GEOM_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Surface handle widening to SURF_t, GEOM_t and ENTITY_t, each declared directly for the
   /// single-conversion reason given at INSTANCE_t. TORUS.create writes one, and TORUS.ask and
   /// make_solid_body take one.
   /// </summary>
   public struct TORUS_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public TORUS_t(int value) { this.value = value; }
      public static implicit operator int(TORUS_t operand) { return operand.value; }
      public static implicit operator TORUS_t(int operand) { return new TORUS_t(operand); }
      public static readonly TORUS_t @null = new TORUS_t();
      public static implicit operator SURF_t(TORUS_t operand) { return new SURF_t(operand.value); }
      public static implicit operator GEOM_t(TORUS_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(TORUS_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Surface handle with the same three widenings as TORUS_t.
   /// </summary>
   public struct BLENDSF_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public BLENDSF_t(int value) { this.value = value; }
      public static implicit operator int(BLENDSF_t operand) { return operand.value; }
      public static implicit operator BLENDSF_t(int operand) { return new BLENDSF_t(operand); }
      public static readonly BLENDSF_t @null = new BLENDSF_t();
      public static implicit operator SURF_t(BLENDSF_t operand) { return new SURF_t(operand.value); }
      public static implicit operator GEOM_t(BLENDSF_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(BLENDSF_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Surface handle widening like TORUS_t.
   /// </summary>
   public struct OFFSET_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public OFFSET_t(int value) { this.value = value; }
      public static implicit operator int(OFFSET_t operand) { return operand.value; }
      public static implicit operator OFFSET_t(int operand) { return new OFFSET_t(operand); }
      public static readonly OFFSET_t @null = new OFFSET_t();
      public static implicit operator SURF_t(OFFSET_t operand) { return new SURF_t(operand.value); }
      public static implicit operator GEOM_t(OFFSET_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(OFFSET_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Surface handle widening like TORUS_t.
   /// </summary>
   public struct FSURF_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public FSURF_t(int value) { this.value = value; }
      public static implicit operator int(FSURF_t operand) { return operand.value; }
      public static implicit operator FSURF_t(int operand) { return new FSURF_t(operand); }
      public static readonly FSURF_t @null = new FSURF_t();
      public static implicit operator SURF_t(FSURF_t operand) { return new SURF_t(operand.value); }
      public static implicit operator GEOM_t(FSURF_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(FSURF_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Curve handle widening to CURVE_t, GEOM_t and ENTITY_t. A LINE_t can therefore be stored in a
   /// CURVE_t field, such as the curve of SPUN_sf_t or SWEPT_sf_t.
   /// </summary>
   public struct LINE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public LINE_t(int value) { this.value = value; }
      public static implicit operator int(LINE_t operand) { return operand.value; }
      public static implicit operator LINE_t(int operand) { return new LINE_t(operand); }
      public static readonly LINE_t @null = new LINE_t();
      public static implicit operator CURVE_t(LINE_t operand) { return new CURVE_t(operand.value); }
      public static implicit operator GEOM_t(LINE_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(LINE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Curve handle with the same three widenings as LINE_t.
   /// </summary>
   public struct ICURVE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public ICURVE_t(int value) { this.value = value; }
      public static implicit operator int(ICURVE_t operand) { return operand.value; }
      public static implicit operator ICURVE_t(int operand) { return new ICURVE_t(operand); }
      public static readonly ICURVE_t @null = new ICURVE_t();
      public static implicit operator CURVE_t(ICURVE_t operand) { return new CURVE_t(operand.value); }
      public static implicit operator GEOM_t(ICURVE_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(ICURVE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Curve handle widening like LINE_t.
   /// </summary>
   public struct FCURVE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public FCURVE_t(int value) { this.value = value; }
      public static implicit operator int(FCURVE_t operand) { return operand.value; }
      public static implicit operator FCURVE_t(int operand) { return new FCURVE_t(operand); }
      public static readonly FCURVE_t @null = new FCURVE_t();
      public static implicit operator CURVE_t(FCURVE_t operand) { return new CURVE_t(operand.value); }
      public static implicit operator GEOM_t(FCURVE_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(FCURVE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Curve handle widening like LINE_t.
   /// </summary>
   public struct TRCURVE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public TRCURVE_t(int value) { this.value = value; }
      public static implicit operator int(TRCURVE_t operand) { return operand.value; }
      public static implicit operator TRCURVE_t(int operand) { return new TRCURVE_t(operand); }
      public static readonly TRCURVE_t @null = new TRCURVE_t();
      public static implicit operator CURVE_t(TRCURVE_t operand) { return new CURVE_t(operand.value); }
      public static implicit operator GEOM_t(TRCURVE_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(TRCURVE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Curve handle widening like LINE_t.
   /// </summary>
   public struct BCURVE_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public BCURVE_t(int value) { this.value = value; }
      public static implicit operator int(BCURVE_t operand) { return operand.value; }
      public static implicit operator BCURVE_t(int operand) { return new BCURVE_t(operand); }
      public static readonly BCURVE_t @null = new BCURVE_t();
      public static implicit operator CURVE_t(BCURVE_t operand) { return new CURVE_t(operand.value); }
      public static implicit operator GEOM_t(BCURVE_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(BCURVE_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Transform handle that widens only to ENTITY_t; TRANSF.create writes one, and VECTOR.transform
   /// takes one by value.
   /// </summary>
   public struct TRANSF_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public TRANSF_t(int value) { this.value = value; }
      public static implicit operator int(TRANSF_t operand) { return operand.value; }
      public static implicit operator TRANSF_t(int operand) { return new TRANSF_t(operand); }
      public static readonly TRANSF_t @null = new TRANSF_t();
      public static implicit operator ENTITY_t(TRANSF_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Widens only to ENTITY_t, with no intermediate supertype.
   /// </summary>
   public struct GROUP_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public GROUP_t(int value) { this.value = value; }
      public static implicit operator int(GROUP_t operand) { return operand.value; }
      public static implicit operator GROUP_t(int operand) { return new GROUP_t(operand); }
      public static readonly GROUP_t @null = new GROUP_t();
      public static implicit operator ENTITY_t(GROUP_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Widens only to ENTITY_t, like GROUP_t.
   /// </summary>
   public struct ATTDEF_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public ATTDEF_t(int value) { this.value = value; }
      public static implicit operator int(ATTDEF_t operand) { return operand.value; }
      public static implicit operator ATTDEF_t(int operand) { return new ATTDEF_t(operand); }
      public static readonly ATTDEF_t @null = new ATTDEF_t();
      public static implicit operator ENTITY_t(ATTDEF_t operand) { return new ENTITY_t(operand.value); }
   }
   /// <summary>
   /// Declares no conversion to ENTITY_t or to any other handle, so it cannot be passed where an
   /// entity is asked for; only int crosses in and out.
   /// </summary>
   public struct MARK_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public MARK_t(int value) { this.value = value; }
      public static implicit operator int(MARK_t operand) { return operand.value; }
      public static implicit operator MARK_t(int operand) { return new MARK_t(operand); }
      public static readonly MARK_t @null = new MARK_t();
   }
   /// <summary>
   /// Like MARK_t, convertible only to and from int.
   /// </summary>
   public struct MEMORY_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public MEMORY_t(int value) { this.value = value; }
      public static implicit operator int(MEMORY_t operand) { return operand.value; }
      public static implicit operator MEMORY_t(int operand) { return new MEMORY_t(operand); }
      public static readonly MEMORY_t @null = new MEMORY_t();
   }
}
