/* Stand-in for the Parasolid kernel (pskernel.dll), a modelling engine that can't be had here; it
   is not rebuilt. A plain entity table holds each entity's class and data, and each PK_* function
   that the NXPK wrappers call is answered from what the table holds. A wrong or unknown tag gives
   a kernel error code, and the arrays handed back are allocated here, so PK_MEMORY_free frees
   them. The build (002_NXPK/src/NXPK.csproj) compiles this file with gcc into the library that
   DllImport("pskernel.dll") loads. */
#include <math.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* Codes mirrored from 002_NXPK/src/PK: ERROR.code_t and CLASS_t (PK_base_types.cs). */
enum {
    no_errors = 0, not_an_entity = 1, wrong_entity = 2, bad_value = 3, memory_full = 4
};
enum {
    PK_CLASS_partition = 4001, PK_CLASS_transf = 4002, PK_CLASS_point = 4003,
    PK_CLASS_line = 4010, PK_CLASS_circle = 4011, PK_CLASS_icurve = 4012, PK_CLASS_spcurve = 4013,
    PK_CLASS_fcurve = 4014,
    PK_CLASS_plane = 4020, PK_CLASS_cyl = 4021, PK_CLASS_cone = 4022, PK_CLASS_sphere = 4023,
    PK_CLASS_torus = 4024, PK_CLASS_bsurf = 4025, PK_CLASS_blendsf = 4026, PK_CLASS_offset = 4027,
    PK_CLASS_swept = 4028, PK_CLASS_spun = 4029, PK_CLASS_fsurf = 4030,
    PK_CLASS_part = 4040, PK_CLASS_assembly = 4041, PK_CLASS_body = 4042, PK_CLASS_instance = 4043,
    PK_CLASS_region = 4044, PK_CLASS_shell = 4045, PK_CLASS_face = 4046, PK_CLASS_loop = 4047,
    PK_CLASS_fin = 4048, PK_CLASS_edge = 4049, PK_CLASS_vertex = 4050
};

/* Records laid out as in 002_NXPK/src/PK/PK_sf_types.cs. */
typedef int PK_LOGICAL_t;
typedef struct { double coord[3]; } PK_VECTOR_t;
typedef struct { double low, high; } PK_INTERVAL_t;
typedef struct { PK_VECTOR_t location, axis; } PK_AXIS1_sf_t;
typedef struct { PK_VECTOR_t location, axis, ref_direction; } PK_AXIS2_sf_t;
typedef struct { PK_VECTOR_t position; } PK_POINT_sf_t;
typedef struct { PK_AXIS2_sf_t basis_set; } PK_PLANE_sf_t;
typedef struct { PK_AXIS2_sf_t basis_set; double radius; } PK_CYL_sf_t, PK_SPHERE_sf_t;
typedef struct { PK_AXIS2_sf_t basis_set; double radius, semi_angle; } PK_CONE_sf_t;
typedef struct { PK_AXIS2_sf_t basis_set; double major_radius, minor_radius; } PK_TORUS_sf_t;
typedef struct { int curve; PK_AXIS1_sf_t axis; } PK_SPUN_sf_t;
typedef struct { int curve; PK_VECTOR_t direction; } PK_SWEPT_sf_t;
typedef struct { double matrix[16]; } PK_TRANSF_sf_t;

#define LINEAR_PRECISION 1.0e-8
#define ANGULAR_PRECISION 1.0e-11

/* One entity. Geometry keeps its basis set in loc, axis and ref, its sizes in r1 and r2, and a
   transf its matrix in m; spun and swept surfaces keep their profile curve in geom. */
typedef struct {
    int cls, identifier, user_field;
    int part;                   /* the body owning topology, and geometry attached to it */
    int geom;                   /* spun, swept: profile curve */
    double loc[3], axis[3], ref[3], r1, r2, m[16];
} entity_t;

static entity_t *table;         /* indexed by tag; tag 0 is the null tag */
static int n_tags, capacity, partition;

#define E(tag) (&table[tag])

static int new_entity(int cls)
{
    if (n_tags + 1 >= capacity) {
        capacity = capacity ? capacity * 2 : 256;
        table = realloc(table, capacity * sizeof(entity_t));
    }
    if (!partition && cls != PK_CLASS_partition)
        partition = new_entity(PK_CLASS_partition);
    int tag = ++n_tags;
    memset(E(tag), 0, sizeof(entity_t));
    E(tag)->cls = cls;
    E(tag)->identifier = tag;
    return tag;
}

static int is_tag(int tag) { return tag > 0 && tag <= n_tags; }

/* Class families by the numbering above. */
static int is_curve_class(int cls) { return cls >= PK_CLASS_line && cls < PK_CLASS_plane; }
static int is_surf_class(int cls) { return cls >= PK_CLASS_plane && cls < PK_CLASS_part; }
static int is_geom_class(int cls) { return cls == PK_CLASS_point || is_curve_class(cls) || is_surf_class(cls); }
static int is_topol_class(int cls) { return cls >= PK_CLASS_part; }
static int is_part_class(int cls) { return cls >= PK_CLASS_part && cls <= PK_CLASS_body; }

/* no_errors when tag is an entity of class cls (any class for 0). */
static int check(int tag, int cls)
{
    if (!is_tag(tag)) return not_an_entity;
    return cls && E(tag)->cls != cls ? wrong_entity : no_errors;
}
#define CHECK(tag, cls) do { int err_ = check(tag, cls); if (err_) return err_; } while (0)

/* ---- vectors ---- */

static double dot(const double *a, const double *b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
static double norm(const double *a) { return sqrt(dot(a, a)); }
static void cross(const double *a, const double *b, double *c)
{
    double x = a[1] * b[2] - a[2] * b[1], y = a[2] * b[0] - a[0] * b[2], z = a[0] * b[1] - a[1] * b[0];
    c[0] = x; c[1] = y; c[2] = z;
}
static int is_unit(const double *a) { return fabs(norm(a) - 1.0) <= LINEAR_PRECISION; }

/* ---- memory and lists ---- */

int PK_MEMORY_alloc(int n_bytes, void **pointer)
{
    *pointer = malloc(n_bytes > 0 ? n_bytes : 1);
    return *pointer ? no_errors : memory_full;
}

int PK_MEMORY_free(void *pointer)
{
    free(pointer);
    return no_errors;
}

/* ---- geometry ---- */

static void set_vec(double *to, const PK_VECTOR_t *from) { memcpy(to, from->coord, sizeof(double) * 3); }
static PK_VECTOR_t vec(const double *from) { PK_VECTOR_t v; memcpy(v.coord, from, sizeof(double) * 3); return v; }

/* A basis set needs unit axis and reference directions at right angles. */
static int set_axis2(int tag, const PK_AXIS2_sf_t *basis)
{
    set_vec(E(tag)->loc, &basis->location);
    set_vec(E(tag)->axis, &basis->axis);
    set_vec(E(tag)->ref, &basis->ref_direction);
    return is_unit(E(tag)->axis) && is_unit(E(tag)->ref)
        && fabs(dot(E(tag)->axis, E(tag)->ref)) <= LINEAR_PRECISION;
}

static PK_AXIS2_sf_t axis2(int tag)
{
    PK_AXIS2_sf_t basis = { vec(E(tag)->loc), vec(E(tag)->axis), vec(E(tag)->ref) };
    return basis;
}

/* Makes a geometric entity of class cls on the basis set and sizes, when they are valid. */
static int create_basis_geom(int cls, const PK_AXIS2_sf_t *basis, double r1, double r2, int valid, int *geom)
{
    int tag = new_entity(cls);
    E(tag)->r1 = r1;
    E(tag)->r2 = r2;
    if (!set_axis2(tag, basis) || !valid) {
        n_tags--;
        return bad_value;
    }
    *geom = tag;
    return no_errors;
}

int PK_PLANE_create(const PK_PLANE_sf_t *sf, int *plane)
{
    return create_basis_geom(PK_CLASS_plane, &sf->basis_set, 0, 0, 1, plane);
}
int PK_CYL_create(const PK_CYL_sf_t *sf, int *cyl)
{
    return create_basis_geom(PK_CLASS_cyl, &sf->basis_set, sf->radius, 0, sf->radius > 0, cyl);
}
int PK_SPHERE_create(const PK_SPHERE_sf_t *sf, int *sphere)
{
    return create_basis_geom(PK_CLASS_sphere, &sf->basis_set, sf->radius, 0, sf->radius > 0, sphere);
}
int PK_CONE_create(const PK_CONE_sf_t *sf, int *cone)
{
    return create_basis_geom(PK_CLASS_cone, &sf->basis_set, sf->radius, sf->semi_angle,
                             sf->radius >= 0 && sf->semi_angle > 0 && sf->semi_angle < M_PI / 2, cone);
}
int PK_TORUS_create(const PK_TORUS_sf_t *sf, int *torus)
{
    return create_basis_geom(PK_CLASS_torus, &sf->basis_set, sf->major_radius, sf->minor_radius,
                             sf->major_radius > 0 && sf->minor_radius > 0, torus);
}

int PK_PLANE_ask(int plane, PK_PLANE_sf_t *sf)
{
    CHECK(plane, PK_CLASS_plane);
    sf->basis_set = axis2(plane);
    return no_errors;
}
int PK_CYL_ask(int cyl, PK_CYL_sf_t *sf)
{
    CHECK(cyl, PK_CLASS_cyl);
    sf->basis_set = axis2(cyl);
    sf->radius = E(cyl)->r1;
    return no_errors;
}
int PK_SPHERE_ask(int sphere, PK_SPHERE_sf_t *sf)
{
    CHECK(sphere, PK_CLASS_sphere);
    sf->basis_set = axis2(sphere);
    sf->radius = E(sphere)->r1;
    return no_errors;
}
int PK_CONE_ask(int cone, PK_CONE_sf_t *sf)
{
    CHECK(cone, PK_CLASS_cone);
    sf->basis_set = axis2(cone);
    sf->radius = E(cone)->r1;
    sf->semi_angle = E(cone)->r2;
    return no_errors;
}
int PK_TORUS_ask(int torus, PK_TORUS_sf_t *sf)
{
    CHECK(torus, PK_CLASS_torus);
    sf->basis_set = axis2(torus);
    sf->major_radius = E(torus)->r1;
    sf->minor_radius = E(torus)->r2;
    return no_errors;
}

/* Spun and swept surfaces hold a profile curve that must be a curve entity. */
static int check_curve(int curve)
{
    CHECK(curve, 0);
    return is_curve_class(E(curve)->cls) ? no_errors : wrong_entity;
}

int PK_SPUN_create(const PK_SPUN_sf_t *sf, int *spun)
{
    int err = check_curve(sf->curve);
    if (err) return err;
    if (!is_unit(sf->axis.axis.coord)) return bad_value;
    int tag = new_entity(PK_CLASS_spun);
    E(tag)->geom = sf->curve;
    set_vec(E(tag)->loc, &sf->axis.location);
    set_vec(E(tag)->axis, &sf->axis.axis);
    *spun = tag;
    return no_errors;
}
int PK_SPUN_ask(int spun, PK_SPUN_sf_t *sf)
{
    CHECK(spun, PK_CLASS_spun);
    sf->curve = E(spun)->geom;
    sf->axis.location = vec(E(spun)->loc);
    sf->axis.axis = vec(E(spun)->axis);
    return no_errors;
}

int PK_SWEPT_create(const PK_SWEPT_sf_t *sf, int *swept)
{
    int err = check_curve(sf->curve);
    if (err) return err;
    if (!is_unit(sf->direction.coord)) return bad_value;
    int tag = new_entity(PK_CLASS_swept);
    E(tag)->geom = sf->curve;
    set_vec(E(tag)->axis, &sf->direction);
    *swept = tag;
    return no_errors;
}
int PK_SWEPT_ask(int swept, PK_SWEPT_sf_t *sf)
{
    CHECK(swept, PK_CLASS_swept);
    sf->curve = E(swept)->geom;
    sf->direction = vec(E(swept)->axis);
    return no_errors;
}

int PK_POINT_create(const PK_POINT_sf_t *sf, int *point)
{
    int tag = new_entity(PK_CLASS_point);
    set_vec(E(tag)->loc, &sf->position);
    *point = tag;
    return no_errors;
}
int PK_POINT_ask(int point, PK_POINT_sf_t *sf)
{
    CHECK(point, PK_CLASS_point);
    sf->position = vec(E(point)->loc);
    return no_errors;
}

/* A transformation acts on positions as a 4x4 matrix on (x, y, z, 1); its last diagonal term
   scales the result and may not be 0. */
int PK_TRANSF_create(const PK_TRANSF_sf_t *sf, int *transf)
{
    if (sf->matrix[15] == 0) return bad_value;
    int tag = new_entity(PK_CLASS_transf);
    memcpy(E(tag)->m, sf->matrix, sizeof sf->matrix);
    *transf = tag;
    return no_errors;
}

int PK_VECTOR_transform(PK_VECTOR_t vector, int transf, PK_VECTOR_t *transformed)
{
    CHECK(transf, PK_CLASS_transf);
    const double *m = E(transf)->m, *v = vector.coord;
    double w = m[12] * v[0] + m[13] * v[1] + m[14] * v[2] + m[15];
    if (w == 0) return bad_value;
    for (int i = 0; i < 3; i++)
        transformed->coord[i] = (m[4 * i] * v[0] + m[4 * i + 1] * v[1] + m[4 * i + 2] * v[2] + m[4 * i + 3]) / w;
    return no_errors;
}

int PK_VECTOR_is_equal(PK_VECTOR_t vector_1, PK_VECTOR_t vector_2, PK_LOGICAL_t *is_equal)
{
    double d[3];
    for (int i = 0; i < 3; i++) d[i] = vector_1.coord[i] - vector_2.coord[i];
    *is_equal = norm(d) <= LINEAR_PRECISION;
    return no_errors;
}

int PK_VECTOR_is_parallel(PK_VECTOR_t vector_1, PK_VECTOR_t vector_2, PK_LOGICAL_t *is_parallel)
{
    double c[3], lengths = norm(vector_1.coord) * norm(vector_2.coord);
    cross(vector_1.coord, vector_2.coord, c);
    *is_parallel = lengths > 0 && norm(c) <= ANGULAR_PRECISION * lengths;
    return no_errors;
}

int PK_VECTOR_is_zero(PK_VECTOR_t vector, PK_LOGICAL_t *is_zero)
{
    *is_zero = norm(vector.coord) <= LINEAR_PRECISION;
    return no_errors;
}

/* ---- entities ---- */

int PK_ENTITY_is(int may_be_entity, PK_LOGICAL_t *is_entity)
{
    *is_entity = is_tag(may_be_entity);
    return no_errors;
}

int PK_ENTITY_ask_class(int entity, int *cls)
{
    CHECK(entity, 0);
    *cls = E(entity)->cls;
    return no_errors;
}

#define IS(name, test) \
    int PK_ENTITY_is_##name(int entity, PK_LOGICAL_t *is) \
    { CHECK(entity, 0); *is = test(E(entity)->cls); return no_errors; }
IS(curve, is_curve_class)
IS(surf, is_surf_class)
IS(geom, is_geom_class)
IS(topol, is_topol_class)
IS(part, is_part_class)

static const char *class_name(int cls)
{
    static const struct { int cls; const char *name; } names[] = {
        { PK_CLASS_partition, "partition" }, { PK_CLASS_transf, "transformation" }, { PK_CLASS_point, "point" },
        { PK_CLASS_circle, "circle" }, { PK_CLASS_plane, "plane" }, { PK_CLASS_cyl, "cylinder" },
        { PK_CLASS_cone, "cone" }, { PK_CLASS_sphere, "sphere" }, { PK_CLASS_torus, "torus" },
        { PK_CLASS_swept, "swept surface" }, { PK_CLASS_spun, "spun surface" }, { PK_CLASS_body, "body" },
        { PK_CLASS_region, "region" }, { PK_CLASS_shell, "shell" }, { PK_CLASS_face, "face" },
        { PK_CLASS_loop, "loop" }, { PK_CLASS_fin, "fin" }, { PK_CLASS_edge, "edge" }, { PK_CLASS_vertex, "vertex" },
    };
    for (size_t i = 0; i < sizeof names / sizeof names[0]; i++)
        if (names[i].cls == cls) return names[i].name;
    return "entity";
}

/* The class in words and the identifier, e.g. "cylinder 12". */
int PK_ENTITY_ask_description(int entity, const void *options, char **description)
{
    (void)options;
    CHECK(entity, 0);
    char text[64];
    snprintf(text, sizeof text, "%s %d", class_name(E(entity)->cls), E(entity)->identifier);
    *description = strdup(text);
    return *description ? no_errors : memory_full;
}

int PK_ENTITY_ask_identifier(int entity, int *identifier)
{
    CHECK(entity, 0);
    *identifier = E(entity)->identifier;
    return no_errors;
}

int PK_ENTITY_ask_user_field(int entity, int *user_field)
{
    CHECK(entity, 0);
    *user_field = E(entity)->user_field;
    return no_errors;
}

int PK_ENTITY_set_user_field(int entity, const int *user_field)
{
    CHECK(entity, 0);
    E(entity)->user_field = *user_field;
    return no_errors;
}

/* The stand-in makes no groups, so no entity is in one. */
int PK_ENTITY_ask_owning_groups(int entity, int *n_groups, int **groups)
{
    CHECK(entity, 0);
    *n_groups = 0;
    *groups = NULL;
    return no_errors;
}

/* Every entity lives in the one partition of the session. */
int PK_ENTITY_ask_partition(int entity, int *entity_partition)
{
    CHECK(entity, 0);
    *entity_partition = partition;
    return no_errors;
}

/* Geometry and transformations are copied alone, with no owner and no user field. */
int PK_ENTITY_copy(int entity, int *entity_copy)
{
    CHECK(entity, 0);
    int cls = E(entity)->cls;
    if (!is_geom_class(cls) && cls != PK_CLASS_transf) return wrong_entity;
    int tag = new_entity(cls), identifier = E(tag)->identifier;
    *E(tag) = *E(entity);
    E(tag)->identifier = identifier;
    E(tag)->user_field = 0;
    E(tag)->part = 0;
    *entity_copy = tag;
    return no_errors;
}
