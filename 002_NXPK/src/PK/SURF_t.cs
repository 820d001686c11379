namespace PK
{
   public struct SURF_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public SURF_t(int value) { this.value = value; }
      public static implicit operator int(SURF_t operand) { return operand.value; }
      public static implicit operator SURF_t(int operand) { return new SURF_t(operand); }
      public static readonly SURF_t @null = new SURF_t();
      public static implicit operator GEOM_t(SURF_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(SURF_t operand) { return new ENTITY_t(operand.value); }
      public static implicit operator CYL_t(SURF_t operand) { return new CYL_t(operand.value); }
      public static implicit operator CONE_t(SURF_t operand) { return new CONE_t(operand.value); }
      public static implicit operator PLANE_t(SURF_t operand) { return new PLANE_t(operand.value); }
      public static implicit operator SPHERE_t(SURF_t operand) { return new SPHERE_t(operand.value); }
      public static implicit operator TORUS_t(SURF_t operand) { return new TORUS_t(operand.value); }
      public static implicit operator BSURF_t(SURF_t operand) { return new BSURF_t(operand.value); }
      public static implicit operator BLENDSF_t(SURF_t operand) { return new BLENDSF_t(operand.value); }
      public static implicit operator OFFSET_t(SURF_t operand) { return new OFFSET_t(operand.value); }
      public static implicit operator SWEPT_t(SURF_t operand) { return new SWEPT_t(operand.value); }
      public static implicit operator SPUN_t(SURF_t operand) { return new SPUN_t(operand.value); }
      public static implicit operator FSURF_t(SURF_t operand) { return new FSURF_t(operand.value); }
   }
   public struct SWEPT_t
   {
      public int Value { get { return this.value; } set { this.value = value; } }
      int value;
      public SWEPT_t(int value) { this.value = value; }
      public static implicit operator int(SWEPT_t operand) { return operand.value; }
      public static implicit operator SWEPT_t(int operand) { return new SWEPT_t(operand); }
      public static readonly SWEPT_t @null = new SWEPT_t();
      public static implicit operator SURF_t(SWEPT_t operand) { return new SURF_t(operand.value); }
      public static implicit operator GEOM_t(SWEPT_t operand) { return new GEOM_t(operand.value); }
      public static implicit operator ENTITY_t(SWEPT_t operand) { return new ENTITY_t(operand.value); }
   }
}
