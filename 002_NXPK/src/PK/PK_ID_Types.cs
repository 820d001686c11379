namespace PK
{
	/// <summary>
	/// Wraps a single int handle as its own type, while the implicit conversions to and from int
	/// let it stand wherever an int is expected and the reverse, so the wrapper adds no checking of
	/// its own.
	/// </summary>
	public struct ENTITY_t
	{
		private int value;

		/// <summary>
		/// Because this is a struct, setting Value on a copy, such as one produced by a conversion
		/// operator, leaves the original variable unchanged.
		/// </summary>
		public int Value
		{
			get
			{
				return value;
			}
			set
			{
				this.value = value;
			}
		}

		/// <summary>
		/// Stores the number as given with no range check, so zero and negative values are
		/// accepted.
		/// </summary>
		public ENTITY_t(int value)
		{
			this.value = value;
		}

		/// <summary>
		/// Lets an ENTITY_t be passed straight to code taking int; for example new ENTITY_t(42)
		/// converts to 42.
		/// </summary>
		public static implicit operator int(ENTITY_t operand)
		{
			return operand.value;
		}

		/// <summary>
		/// With the operator above, values round-trip: the int 7 becomes ENTITY_t(7) and converts
		/// back to 7 unchanged.
		/// </summary>
		public static implicit operator ENTITY_t(int operand)
		{
			return new ENTITY_t(operand);
		}

		public static readonly ENTITY_t @null = default(ENTITY_t);

		/// <summary>
		/// Each conversion from here on copies the integer unchanged into the target wrapper and
		/// checks nothing about what the number refers to, so an ENTITY_t with value 12 becomes an
		/// ATTRIB_t, FACE_t or any other listed type with value 12.
		/// </summary>
		public static implicit operator ATTRIB_t(ENTITY_t operand)
		{
			return new ATTRIB_t(operand.Value);
		}

		public static implicit operator ATTDEF_t(ENTITY_t operand)
		{
			return new ATTDEF_t(operand.Value);
		}

		public static implicit operator GROUP_t(ENTITY_t operand)
		{
			return new GROUP_t(operand.Value);
		}

		public static implicit operator INSTANCE_t(ENTITY_t operand)
		{
			return new INSTANCE_t(operand.Value);
		}

		public static implicit operator GEOM_t(ENTITY_t operand)
		{
			return new GEOM_t(operand.Value);
		}

		public static implicit operator TRANSF_t(ENTITY_t operand)
		{
			return new TRANSF_t(operand.Value);
		}

		public static implicit operator TOPOL_t(ENTITY_t operand)
		{
			return new TOPOL_t(operand.Value);
		}

		public static implicit operator BODY_t(ENTITY_t operand)
		{
			return new BODY_t(operand.Value);
		}

		public static implicit operator ASSEMBLY_t(ENTITY_t operand)
		{
			return new ASSEMBLY_t(operand.Value);
		}

		public static implicit operator PART_t(ENTITY_t operand)
		{
			return new PART_t(operand.Value);
		}

		public static implicit operator REGION_t(ENTITY_t operand)
		{
			return new REGION_t(operand.Value);
		}

		public static implicit operator SHELL_t(ENTITY_t operand)
		{
			return new SHELL_t(operand.Value);
		}

		public static implicit operator FACE_t(ENTITY_t operand)
		{
			return new FACE_t(operand.Value);
		}

		public static implicit operator LOOP_t(ENTITY_t operand)
		{
			return new LOOP_t(operand.Value);
		}

		public static implicit operator EDGE_t(ENTITY_t operand)
		{
			return new EDGE_t(operand.Value);
		}

		public static implicit operator FIN_t(ENTITY_t operand)
		{
			return new FIN_t(operand.Value);
		}

		public static implicit operator VERTEX_t(ENTITY_t operand)
		{
			return new VERTEX_t(operand.Value);
		}

		public static implicit operator SURF_t(ENTITY_t operand)
		{
			return new SURF_t(operand.Value);
		}

		public static implicit operator CURVE_t(ENTITY_t operand)
		{
			return new CURVE_t(operand.Value);
		}

		public static implicit operator POINT_t(ENTITY_t operand)
		{
			return new POINT_t(operand.Value);
		}

		public static implicit operator CIRCLE_t(ENTITY_t operand)
		{
			return new CIRCLE_t(operand.Value);
		}

		public static implicit operator ELLIPSE_t(ENTITY_t operand)
		{
			return new ELLIPSE_t(operand.Value);
		}

		public static implicit operator LINE_t(ENTITY_t operand)
		{
			return new LINE_t(operand.Value);
		}

		public static implicit operator TRCURVE_t(ENTITY_t operand)
		{
			return new TRCURVE_t(operand.Value);
		}

		public static implicit operator BCURVE_t(ENTITY_t operand)
		{
			return new BCURVE_t(operand.Value);
		}

		public static implicit operator SPCURVE_t(ENTITY_t operand)
		{
			return new SPCURVE_t(operand.Value);
		}

		public static implicit operator FCURVE_t(ENTITY_t operand)
		{
			return new FCURVE_t(operand.Value);
		}

		public static implicit operator ICURVE_t(ENTITY_t operand)
		{
			return new ICURVE_t(operand.Value);
		}

		public static implicit operator CYL_t(ENTITY_t operand)
		{
			return new CYL_t(operand.Value);
		}

		public static implicit operator CONE_t(ENTITY_t operand)
		{
			return new CONE_t(operand.Value);
		}

		public static implicit operator PLANE_t(ENTITY_t operand)
		{
			return new PLANE_t(operand.Value);
		}

		public static implicit operator SPHERE_t(ENTITY_t operand)
		{
			return new SPHERE_t(operand.Value);
		}

		public static implicit operator TORUS_t(ENTITY_t operand)
		{
			return new TORUS_t(operand.Value);
		}

		public static implicit operator BSURF_t(ENTITY_t operand)
		{
			return new BSURF_t(operand.Value);
		}

		public static implicit operator BLENDSF_t(ENTITY_t operand)
		{
			return new BLENDSF_t(operand.Value);
		}

		public static implicit operator OFFSET_t(ENTITY_t operand)
		{
			return new OFFSET_t(operand.Value);
		}

		public static implicit operator SWEPT_t(ENTITY_t operand)
		{
			return new SWEPT_t(operand.Value);
		}

		public static implicit operator SPUN_t(ENTITY_t operand)
		{
			return new SPUN_t(operand.Value);
		}

		public static implicit operator FSURF_t(ENTITY_t operand)
		{
			return new FSURF_t(operand.Value);
		}
	}
}
namespace PK
{
	/// <summary>
	/// Same int-wrapping pattern as ENTITY_t, but it declares conversions only toward CURVE_t,
	/// GEOM_t and ENTITY_t; getting an ELLIPSE_t from an ENTITY_t relies on the ELLIPSE_t operator
	/// that ENTITY_t declares.
	/// </summary>
	public struct ELLIPSE_t
	{
		private int value;

		public int Value
		{
			get
			{
				return value;
			}
			set
			{
				this.value = value;
			}
		}

		public ELLIPSE_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(ELLIPSE_t operand)
		{
			return operand.value;
		}

		public static implicit operator ELLIPSE_t(int operand)
		{
			return new ELLIPSE_t(operand);
		}

		/// <summary>
		/// Holds value 0, the same number ENTITY_t.@null carries, since every conversion shown
		/// copies the int.
		/// </summary>
		public static readonly ELLIPSE_t @null = default(ELLIPSE_t);

		/// <summary>
		/// C# applies at most one user-defined conversion implicitly, so an ELLIPSE_t cannot reach
		/// GEOM_t or ENTITY_t by going through CURVE_t; each target needs its own direct operator,
		/// which is why the next two exist.
		/// </summary>
		public static implicit operator CURVE_t(ELLIPSE_t operand)
		{
			return new CURVE_t(operand.Value);
		}

		public static implicit operator GEOM_t(ELLIPSE_t operand)
		{
			return new GEOM_t(operand.Value);
		}

		public static implicit operator ENTITY_t(ELLIPSE_t operand)
		{
			return new ENTITY_t(operand.Value);
		}
	}
	
}
namespace PK
{
	/// <summary>
	/// Another int wrapper; an EDGE_t converts implicitly to TOPOL_t and ENTITY_t, and can be
	/// obtained from an ENTITY_t through that type's EDGE_t operator.
	/// </summary>
	public struct EDGE_t
	{
		private int value;

		public int Value
		{
			get
			{
				return value;
			}
			set
			{
				this.value = value;
			}
		}

		public EDGE_t(int value)
		{
			this.value = value;
		}

		public static implicit operator int(EDGE_t operand)
		{
			return operand.value;
		}

		public static implicit operator EDGE_t(int operand)
		{
			return new EDGE_t(operand);
		}

		public static readonly EDGE_t @null = default(EDGE_t);

		/// <summary>
		/// Copies the int unchanged, so an EDGE_t with value 5 becomes TOPOL_t 5, and the next
		/// operator turns the same EDGE_t into ENTITY_t 5.
		/// </summary>
		public static implicit operator TOPOL_t(EDGE_t operand)
		{
			return new TOPOL_t(operand.Value);
		}

		public static implicit operator ENTITY_t(EDGE_t operand)
		{
			return new ENTITY_t(operand.Value);
		}
	}
	
}
