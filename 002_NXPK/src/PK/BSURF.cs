/*
 * Declares the option, result and fault structs and the native B-surface entry points in
 * pskernel.dll; every import uses Cdecl and returns ERROR.code_t. Each option struct has an
 * o_t_version that its constructors set. Each bool constructor ignores its argument and fills
 * defaults. Structs cross by pointer, so any arrays they point at must stay pinned or unmanaged
 * for the whole call. create_fitted takes the create_fitted_o_v layout, which is built from
 * create_fitted_o_t by its converting constructor.
 */
using System.Runtime.InteropServices;

namespace PK
{
	public class BSURF
	{
		public enum form_t
		{
			/// <summary>
			/// Later members count up from this start, so arbitrary_c is 8701 and swept_c is 8711.
			/// Inserting or reordering a member shifts every value after it.
			/// </summary>
			unset_c = 8700,
			arbitrary_c,
			planar_c,
			cylindrical_c,
			conical_c,
			spherical_c,
			toroidal_c,
			revolved_c,
			ruled_c,
			gen_cone_c,
			quadric_c,
			swept_c
		}

		public enum constrained_t
		{
			/// <summary>
			/// Values run from 24000 to 24002; create_constrained reports one of them in
			/// constrained_fault_t.status.
			/// </summary>
			success_c = 24000,
			failure_c,
			not_fit_c
		}

		public enum fitted_t
		{
			/// <summary>
			/// Values run from 23230 (success_c) to 23237 (v_interp_parm_c); create_fitted reports
			/// one of them in fitted_fault_t.status.
			/// </summary>
			success_c = 23230,
			failure_c,
			eval_failure_c,
			bad_range_c,
			bad_tolerance_c,
			bad_eval_type_c,
			u_interp_parm_c,
			v_interp_parm_c
		}

		public struct array_t
		{
			/// <summary>
			/// A raw pointer paired with a count. The constructor stores both unchecked, so length
			/// must match the memory that array points at.
			/// </summary>
			public unsafe BSURF_t* array;

			public int length;

			public unsafe array_t(BSURF_t* array, int length)
			{
				this.array = array;
				this.length = length;
			}
		}

		public struct ask_knots_o_t
		{
			public int o_t_version;

			public LOGICAL_t want_expanded_knots;

			/// <summary>
			/// The flag value is ignored: new ask_knots_o_t(true) and new ask_knots_o_t(false) both
			/// give version 1 with want_expanded_knots false.
			/// </summary>
			public ask_knots_o_t(bool dummy)
				: this(LOGICAL_t.@false)
			{
			}

			public ask_knots_o_t(LOGICAL_t want_expanded_knots)
			{
				// Every constructor sets the version, but default(ask_knots_o_t) skips the
				// constructors and leaves it at 0; the same holds for every option struct here.
				o_t_version = 1;
				this.want_expanded_knots = want_expanded_knots;
			}
		}

		public struct clamp_knots_o_t
		{
			public int o_t_version;

			public clamp_knots_o_t(bool dummy)
			{
				o_t_version = 1;
			}
		}

		public struct constrained_fault_t
		{
			/// <summary>
			/// create_constrained writes this struct through its fault argument; status tells
			/// whether the error fields describe a failure.
			/// </summary>
			public constrained_t status;

			public double distance_error;

			public UV_t distance_uv;

			public double angular_error;

			public UV_t angular_uv;

			public constrained_fault_t(constrained_t status, double distance_error, UV_t distance_uv, double angular_error, UV_t angular_uv)
			{
				this.status = status;
				this.distance_error = distance_error;
				this.distance_uv = distance_uv;
				this.angular_error = angular_error;
				this.angular_uv = angular_uv;
			}
		}

		public struct create_constrained_o_t
		{
			public int o_t_version;

			/// <summary>
			/// n_positions is stored apart from positions and uvs, and n_normals apart from normals
			/// and normal_indices. Nothing here checks that the counts match the memory behind the
			/// pointers.
			/// </summary>
			public int n_positions;

			public unsafe VECTOR_t* positions;

			public unsafe UV_t* uvs;

			public SURF_t uv_surface;

			public int n_normals;

			public unsafe VECTOR1_t* normals;

			public unsafe int* normal_indices;

			public double tolerance;

			public double angular_tolerance;

			public constrained_opt_t optimise;

			public constrained_update_t update;

			/// <summary>
			/// Defaults: no positions or normals, a null surface cast from ENTITY_t.@null,
			/// tolerance 1E-05, angular tolerance 0.0, perf_c optimisation and default_c update.
			/// </summary>
			public unsafe create_constrained_o_t(bool dummy)
				: this(0, null, null, (SURF_t)ENTITY_t.@null, 0, null, null, 1E-05, 0.0, constrained_opt_t.perf_c, constrained_update_t.default_c)
			{
			}

			public unsafe create_constrained_o_t(int n_positions, VECTOR_t* positions, UV_t* uvs, SURF_t uv_surface, int n_normals, VECTOR1_t* normals, int* normal_indices, double tolerance, double angular_tolerance, constrained_opt_t optimise, constrained_update_t update)
			{
				// This struct reports version 2, while most option structs in this class report 1.
				o_t_version = 2;
				this.n_positions = n_positions;
				this.positions = positions;
				this.uvs = uvs;
				this.uv_surface = uv_surface;
				this.n_normals = n_normals;
				this.normals = normals;
				this.normal_indices = normal_indices;
				this.tolerance = tolerance;
				this.angular_tolerance = angular_tolerance;
				this.optimise = optimise;
				this.update = update;
			}
		}

		public struct create_fitted_o_t
		{
			public int o_t_version;

			public SURF.general_t surf;

			public INTERVAL_t u_range;

			public INTERVAL_t v_range;

			public double tolerance;

			public double angular_tolerance;

			public int n_u_interpolation_parms;

			public unsafe double* u_interpolation_parms;

			public int n_v_interpolation_parms;

			public unsafe double* v_interpolation_parms;

			/// <summary>
			/// Defaults: a zeroed SURF.general_t, both ranges 0 to 1, tolerance 1E-05, angular
			/// tolerance 0.0 and no interpolation parameters.
			/// </summary>
			public unsafe create_fitted_o_t(bool dummy)
				: this(default(SURF.general_t), new INTERVAL_t(0.0, 1.0), new INTERVAL_t(0.0, 1.0), 1E-05, 0.0, 0, null, 0, null)
			{
			}

			public unsafe create_fitted_o_t(SURF.general_t surf, INTERVAL_t u_range, INTERVAL_t v_range, double tolerance, double angular_tolerance, int n_u_interpolation_parms, double* u_interpolation_parms, int n_v_interpolation_parms, double* v_interpolation_parms)
			{
				o_t_version = 1;
				this.surf = surf;
				this.u_range = u_range;
				this.v_range = v_range;
				this.tolerance = tolerance;
				this.angular_tolerance = angular_tolerance;
				this.n_u_interpolation_parms = n_u_interpolation_parms;
				this.u_interpolation_parms = u_interpolation_parms;
				this.n_v_interpolation_parms = n_v_interpolation_parms;
				this.v_interpolation_parms = v_interpolation_parms;
			}
		}

		/// <summary>
		/// Has the same fields in the same order as create_fitted_o_t. create_fitted takes this
		/// form by pointer, so its field order must stay in step with the native layout.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct create_fitted_o_v
		{
			public int o_t_version;

			public SURF.general_t surf;

			public INTERVAL_t u_range;

			public INTERVAL_t v_range;

			public double tolerance;

			public double angular_tolerance;

			public int n_u_interpolation_parms;

			public unsafe double* u_interpolation_parms;

			public int n_v_interpolation_parms;

			public unsafe double* v_interpolation_parms;

			/// <summary>
			/// Goes through the full create_fitted_o_t constructor, so the result has version 1 and
			/// the same defaults as create_fitted_o_t(bool).
			/// </summary>
			public unsafe create_fitted_o_v(bool dummy)
				: this(new create_fitted_o_t(default(SURF.general_t), new INTERVAL_t(0.0, 1.0), new INTERVAL_t(0.0, 1.0), 1E-05, 0.0, 0, null, 0, null))
			{
			}

			public unsafe create_fitted_o_v(create_fitted_o_t arg)
			{
				// The version is copied, not set, so converting a default(create_fitted_o_t)
				// passes version 0 on.
				o_t_version = arg.o_t_version;
				surf = arg.surf;
				u_range = arg.u_range;
				v_range = arg.v_range;
				tolerance = arg.tolerance;
				angular_tolerance = arg.angular_tolerance;
				n_u_interpolation_parms = arg.n_u_interpolation_parms;
				u_interpolation_parms = arg.u_interpolation_parms;
				n_v_interpolation_parms = arg.n_v_interpolation_parms;
				v_interpolation_parms = arg.v_interpolation_parms;
			}

			/// <summary>
			/// Copies each field back into create_fitted_o_t. The pointer fields copy addresses, so
			/// both structs then refer to the same parameter arrays.
			/// </summary>
			public static unsafe implicit operator create_fitted_o_t(create_fitted_o_v arg)
			{
				create_fitted_o_t result = default(create_fitted_o_t);
				result.o_t_version = arg.o_t_version;
				result.surf = arg.surf;
				result.u_range = arg.u_range;
				result.v_range = arg.v_range;
				result.tolerance = arg.tolerance;
				result.angular_tolerance = arg.angular_tolerance;
				result.n_u_interpolation_parms = arg.n_u_interpolation_parms;
				result.u_interpolation_parms = arg.u_interpolation_parms;
				result.n_v_interpolation_parms = arg.n_v_interpolation_parms;
				result.v_interpolation_parms = arg.v_interpolation_parms;
				return result;
			}
		}

		public struct fitted_fault_t
		{
			/// <summary>
			/// create_fitted writes this struct through its fault argument; error_uv goes with the
			/// distance and angular errors.
			/// </summary>
			public fitted_t status;

			public double distance_error;

			public double angular_error;

			public UV_t error_uv;

			public fitted_fault_t(fitted_t status, double distance_error, double angular_error, UV_t error_uv)
			{
				this.status = status;
				this.distance_error = distance_error;
				this.angular_error = angular_error;
				this.error_uv = error_uv;
			}
		}

		public struct lower_degree_o_t
		{
			public int o_t_version;

			public LOGICAL_t have_tolerance;

			public double tolerance;

			/// <summary>
			/// Defaults to no tolerance: have_tolerance is false and tolerance is 0.0.
			/// </summary>
			public lower_degree_o_t(bool dummy)
				: this(LOGICAL_t.@false, 0.0)
			{
			}

			public lower_degree_o_t(LOGICAL_t have_tolerance, double tolerance)
			{
				o_t_version = 1;
				this.have_tolerance = have_tolerance;
				this.tolerance = tolerance;
			}
		}

		public struct piecewise_sf_t
		{
			public int u_degree;

			public int v_degree;

			public int n_u_segments;

			public int n_v_segments;

			public int dim;

			public LOGICAL_t is_rational;

			public piecewise_rep_t rep;

			/// <summary>
			/// ask_piecewise fills this struct and create_piecewise reads it. The constructor does
			/// not check coeffs against the degrees, segment counts or dim.
			/// </summary>
			public unsafe double* coeffs;

			public unsafe piecewise_sf_t(int u_degree, int v_degree, int n_u_segments, int n_v_segments, int dim, LOGICAL_t is_rational, piecewise_rep_t rep, double* coeffs)
			{
				this.u_degree = u_degree;
				this.v_degree = v_degree;
				this.n_u_segments = n_u_segments;
				this.n_v_segments = n_v_segments;
				this.dim = dim;
				this.is_rational = is_rational;
				this.rep = rep;
				this.coeffs = coeffs;
			}
		}

		public struct raise_degree_o_t
		{
			public int o_t_version;

			public raise_degree_o_t(bool dummy)
			{
				o_t_version = 1;
			}
		}

		public struct remove_knots_o_t
		{
			public int o_t_version;

			public LOGICAL_t have_tolerance;

			public double tolerance;

			/// <summary>
			/// n_knot_indices is the only count stored beside both knot_indices and
			/// remove_multiplicities.
			/// </summary>
			public int n_knot_indices;

			public unsafe int* knot_indices;

			public unsafe int* remove_multiplicities;

			/// <summary>
			/// Defaults: no tolerance, a count of 0, and both index pointers null.
			/// </summary>
			public unsafe remove_knots_o_t(bool dummy)
				: this(LOGICAL_t.@false, 0.0, 0, null, null)
			{
			}

			public unsafe remove_knots_o_t(LOGICAL_t have_tolerance, double tolerance, int n_knot_indices, int* knot_indices, int* remove_multiplicities)
			{
				o_t_version = 1;
				this.have_tolerance = have_tolerance;
				this.tolerance = tolerance;
				this.n_knot_indices = n_knot_indices;
				this.knot_indices = knot_indices;
				this.remove_multiplicities = remove_multiplicities;
			}
		}

		public struct reparameterise_o_t
		{
			public int o_t_version;

			public LOGICAL_t have_u_interval;

			public INTERVAL_t u_interval;

			public LOGICAL_t have_v_interval;

			public INTERVAL_t v_interval;

			public LOGICAL_t transpose;

			public LOGICAL_t reverse_u;

			public LOGICAL_t reverse_v;

			/// <summary>
			/// Defaults leave both intervals unused (their flags false, each interval 0 to 0) and
			/// turn off transpose and both reversals.
			/// </summary>
			public reparameterise_o_t(bool dummy)
				: this(LOGICAL_t.@false, new INTERVAL_t(0.0, 0.0), LOGICAL_t.@false, new INTERVAL_t(0.0, 0.0), LOGICAL_t.@false, LOGICAL_t.@false, LOGICAL_t.@false)
			{
			}

			public reparameterise_o_t(LOGICAL_t have_u_interval, INTERVAL_t u_interval, LOGICAL_t have_v_interval, INTERVAL_t v_interval, LOGICAL_t transpose, LOGICAL_t reverse_u, LOGICAL_t reverse_v)
			{
				o_t_version = 2;
				this.have_u_interval = have_u_interval;
				this.u_interval = u_interval;
				this.have_v_interval = have_v_interval;
				this.v_interval = v_interval;
				this.transpose = transpose;
				this.reverse_u = reverse_u;
				this.reverse_v = reverse_v;
			}
		}

		/// <summary>
		/// ask_splinewise fills this struct and create_splinewise reads it. There is no defaults
		/// constructor, so all 25 fields come from the single constructor or from default().
		/// </summary>
		public struct splinewise_sf_t
		{
			public int u_degree;

			public int v_degree;

			public int n_u_positions;

			public int n_v_positions;

			public unsafe VECTOR_t* positions;

			public PARAM.end_t u_end;

			public PARAM.end_t v_end;

			/// <summary>
			/// U_end and V_end are fields apart from u_end and v_end, told apart only by letter
			/// case; keep the argument order exact when calling the constructor. The derivs, twist
			/// flags and twist vectors follow the same pattern.
			/// </summary>
			public PARAM.end_t U_end;

			public PARAM.end_t V_end;

			public unsafe VECTOR_t* u_derivs;

			public unsafe VECTOR_t* v_derivs;

			public unsafe VECTOR_t* U_derivs;

			public unsafe VECTOR_t* V_derivs;

			public PARAM.knot_t u_how_knot;

			public PARAM.knot_t v_how_knot;

			public unsafe double* u_knot;

			public unsafe double* v_knot;

			public PARAM.twist_t u_v;

			public PARAM.twist_t u_V;

			public PARAM.twist_t U_v;

			public PARAM.twist_t U_V;

			public VECTOR_t u_v_twist;

			public VECTOR_t u_V_twist;

			public VECTOR_t U_v_twist;

			public VECTOR_t U_V_twist;

			public unsafe splinewise_sf_t(int u_degree, int v_degree, int n_u_positions, int n_v_positions, VECTOR_t* positions, PARAM.end_t u_end, PARAM.end_t v_end, PARAM.end_t U_end, PARAM.end_t V_end, VECTOR_t* u_derivs, VECTOR_t* v_derivs, VECTOR_t* U_derivs, VECTOR_t* V_derivs, PARAM.knot_t u_how_knot, PARAM.knot_t v_how_knot, double* u_knot, double* v_knot, PARAM.twist_t u_v, PARAM.twist_t u_V, PARAM.twist_t U_v, PARAM.twist_t U_V, VECTOR_t u_v_twist, VECTOR_t u_V_twist, VECTOR_t U_v_twist, VECTOR_t U_V_twist)
			{
				this.u_degree = u_degree;
				this.v_degree = v_degree;
				this.n_u_positions = n_u_positions;
				this.n_v_positions = n_v_positions;
				this.positions = positions;
				this.u_end = u_end;
				this.v_end = v_end;
				this.U_end = U_end;
				this.V_end = V_end;
				this.u_derivs = u_derivs;
				this.v_derivs = v_derivs;
				this.U_derivs = U_derivs;
				this.V_derivs = V_derivs;
				this.u_how_knot = u_how_knot;
				this.v_how_knot = v_how_knot;
				this.u_knot = u_knot;
				this.v_knot = v_knot;
				this.u_v = u_v;
				this.u_V = u_V;
				this.U_v = U_v;
				this.U_V = U_V;
				this.u_v_twist = u_v_twist;
				this.u_V_twist = u_V_twist;
				this.U_v_twist = U_v_twist;
				this.U_V_twist = U_V_twist;
			}
		}

		/// <summary>
		/// Each method binds the entry point of the same name with a PK_BSURF_ prefix. Failures
		/// come back as ERROR.code_t values, not as exceptions.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_add_u_knot", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern ERROR.code_t add_u_knot(BSURF_t bsurf, double u);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_add_v_knot", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern ERROR.code_t add_v_knot(BSURF_t bsurf, double v);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_ask", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t ask(BSURF_t bsurf, BSURF_sf_t* bsurf_sf);

		/// <summary>
		/// knots and multiplicities are double** and int**, so the callee writes back array
		/// addresses along with n_knots.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_ask_knots", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t ask_knots(BSURF_t bsurf, PARAM.direction_t u_or_v, ask_knots_o_t* options, int* n_knots, double** knots, int** multiplicities);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_ask_piecewise", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t ask_piecewise(BSURF_t bsurf, piecewise_rep_t rep, piecewise_sf_t* bsurf_piecewise_sf);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_ask_splinewise", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t ask_splinewise(BSURF_t bsurf, splinewise_sf_t* bsurf_splinewise_sf);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_clamp_knots", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t clamp_knots(BSURF_t bsurf, clamp_knots_o_t* options);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_create", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t create(BSURF_sf_t* bsurf_sf, BSURF_t* bsurf);

		/// <summary>
		/// create_constrained fills bsurf and fault together. The counts and pointers in options
		/// must describe live memory for the whole call.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_create_constrained", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t create_constrained(create_constrained_o_t* options, BSURF_t* bsurf, constrained_fault_t* fault);

		/// <summary>
		/// Takes create_fitted_o_v, not create_fitted_o_t; convert with the
		/// create_fitted_o_v(create_fitted_o_t) constructor first.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_create_fitted", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t create_fitted(create_fitted_o_v* options, BSURF_t* bsurf, fitted_fault_t* fault);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_create_piecewise", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t create_piecewise(piecewise_sf_t* bsurf_piecewise_sf, BSURF_t* bsurf);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_create_splinewise", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t create_splinewise(splinewise_sf_t* bsurf_splinewise_sf, BSURF_t* bsurf);

		/// <summary>
		/// Two overloads share the PK_BSURF_eval_approx entry point. This one hands a managed
		/// VECTOR_t[] to the marshaler; the next takes a raw pointer that the caller keeps fixed.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_eval_approx", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern ERROR.code_t eval_approx(BSURF_t bsurf, UV_t uv, int n_u_derivs, int n_v_derivs, LOGICAL_t triangular, VECTOR_t[] p);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_eval_approx", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t eval_approx(BSURF_t bsurf, UV_t uv, int n_u_derivs, int n_v_derivs, LOGICAL_t triangular, VECTOR_t* p);

		/// <summary>
		/// Returns two out count-and-array pairs, one for u and one for v.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_find_g1_discontinuity", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t find_g1_discontinuity(BSURF_t bsurf, int* n_u_discs, double** u_discs, int* n_v_discs, double** v_discs);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_lower_degree", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t lower_degree(BSURF_t bsurf, PARAM.direction_t u_or_v, int decrement, lower_degree_o_t* options);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_make_bcurve_u_isoparam", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t make_bcurve_u_isoparam(BSURF_t bsurf, double param, BCURVE_t* bcurve);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_make_bcurve_v_isoparam", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t make_bcurve_v_isoparam(BSURF_t bsurf, double param, BCURVE_t* bcurve);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_raise_degree", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t raise_degree(BSURF_t bsurf, PARAM.direction_t u_or_v, int increment, raise_degree_o_t* options);

		/// <summary>
		/// Removed knots and their multiplicities come back through out count and array pointers;
		/// options is a remove_knots_o_t.
		/// </summary>
		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_remove_knots", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t remove_knots(BSURF_t bsurf, PARAM.direction_t u_or_v, remove_knots_o_t* options, int* n_knots_removed, double** knots_removed, int** multiplicities);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_reparameterise", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern unsafe ERROR.code_t reparameterise(BSURF_t bsurf, reparameterise_o_t* options);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_set_approx", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern ERROR.code_t set_approx(BSURF_t bsurf, int n_patches, int n_derivs, LOGICAL_t triangular);

		[DllImport("pskernel.dll", EntryPoint = "PK_BSURF_unset_approx", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.Cdecl)]
		public static extern ERROR.code_t unset_approx(BSURF_t bsurf);
	}
}
