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

/* The codes used here, mirrored from 002_NXPK/src/PK: ERROR.code_t and CLASS_t (PK_base_types.cs),
   the edge codes (EDGE.cs) and LOOP.type_t (LOOP.cs). */
enum {
    no_errors = 0, not_an_entity = 1, wrong_entity = 2, bad_value = 3, memory_full = 4
};
enum {
    PK_CLASS_partition = 4001, PK_CLASS_transf = 4002, PK_CLASS_point = 4003,
    PK_CLASS_line = 4010, PK_CLASS_circle = 4011,
    PK_CLASS_plane = 4020, PK_CLASS_cyl = 4021, PK_CLASS_cone = 4022, PK_CLASS_sphere = 4023,
    PK_CLASS_torus = 4024, PK_CLASS_swept = 4028, PK_CLASS_spun = 4029,
    PK_CLASS_part = 4040, PK_CLASS_body = 4042, PK_CLASS_region = 4044, PK_CLASS_shell = 4045,
    PK_CLASS_face = 4046, PK_CLASS_loop = 4047, PK_CLASS_fin = 4048, PK_CLASS_edge = 4049,
    PK_CLASS_vertex = 4050
};
enum {
    PK_EDGE_convexity_smooth_flat_c = 23590, PK_EDGE_convexity_smooth_convex_c = 23591,
    PK_EDGE_convexity_smooth_concave_c = 23592, PK_EDGE_convexity_convex_c = 23597,
    PK_EDGE_convexity_concave_c = 23598,
    PK_EDGE_open_c = 3650, PK_EDGE_closed_c = 3651, PK_EDGE_ring_c = 3652,
    PK_EDGE_wireframe_c = 3700, PK_EDGE_laminar_c = 3701, PK_EDGE_normal_c = 3702, PK_EDGE_general_c = 3703,
    PK_enclosure_outside_c = 5702, PK_enclosure_on_c = 5703,
    PK_LOOP_type_outer_c = 5412, PK_LOOP_type_winding_c = 5414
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
typedef struct { int o_t_version; PK_LOGICAL_t include_vertex_connected; } PK_FACE_ask_faces_adjacent_o_t;
typedef struct { int o_t_version; PK_LOGICAL_t have_angle_tol; double angle_tol; } PK_EDGE_ask_convexity_o_t;
typedef struct { int vertex_type, enclosure, fins_type; } PK_EDGE_ask_type_t;

#define LINEAR_PRECISION 1.0e-8
#define ANGULAR_PRECISION 1.0e-11

/* One entity. Geometry keeps its basis set in loc, axis and ref, its sizes in r1 and r2, and a
   transf its matrix in m. Topology is held by links only: each entity names its body (part), its
   owner (up) and its geometry or edge (geom); all else is found by walking the table. */
typedef struct {
    int cls, identifier, user_field;
    int part;       /* the body of topology, and of geometry attached to it; a body is its own */
    int up;         /* region: body; shell: region; face: shell; loop: face; fin: loop; acorn vertex: shell */
    int geom;       /* face: surface; edge: curve; fin: edge; vertex: point; spun, swept: profile curve */
    int vertex[2];  /* edge: start and end vertex, none for a ring */
    int sense;      /* face: normal along the surface's; fin: along its edge's curve; region: solid */
    double precision, loc[3], axis[3], ref[3], r1, r2, m[16];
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

/* A copy of one entity, with an identifier of its own, no user field and no owner. */
static int copy_entity(int entity)
{
    int tag = new_entity(E(entity)->cls), identifier = E(tag)->identifier;
    *E(tag) = *E(entity);
    E(tag)->identifier = identifier;
    E(tag)->user_field = 0;
    E(tag)->part = 0;
    return tag;
}

static int copy_body(int body);

/* A body is copied whole, with its topology and geometry; geometry and transformations alone. */
int PK_ENTITY_copy(int entity, int *entity_copy)
{
    CHECK(entity, 0);
    int cls = E(entity)->cls;
    if (cls == PK_CLASS_body) *entity_copy = copy_body(entity);
    else if (is_geom_class(cls) || cls == PK_CLASS_transf) *entity_copy = copy_entity(entity);
    else return wrong_entity;
    return no_errors;
}

/* ---- lists handed back to the caller ---- */

typedef struct { int n, capacity, *tags; } list_t;

static int has(const list_t *list, int tag)
{
    for (int i = 0; i < list->n; i++)
        if (list->tags[i] == tag) return 1;
    return 0;
}

/* Adds a tag once; the null tag is left out. */
static void add(list_t *list, int tag)
{
    if (!tag || has(list, tag)) return;
    if (list->n == list->capacity) {
        list->capacity = list->capacity ? list->capacity * 2 : 8;
        list->tags = realloc(list->tags, list->capacity * sizeof(int));
    }
    list->tags[list->n++] = tag;
}

/* Hands the list over as a kernel array that PK_MEMORY_free frees; an empty list as null. */
static int give(list_t *list, int *n, int **tags)
{
    *n = list->n;
    *tags = list->n ? list->tags : NULL;
    if (!list->n) free(list->tags);
    return no_errors;
}

/* ---- walking the topology ---- */

enum { BY_PART, BY_UP, BY_GEOM };

static int link_of(int tag, int by) { return by == BY_PART ? E(tag)->part : by == BY_UP ? E(tag)->up : E(tag)->geom; }

/* The next entity after tag 'after' of class cls (any class for 0) linked to owner as 'by' says,
   in table order. */
static int find_next(int after, int cls, int owner, int by)
{
    for (int t = after + 1; t <= n_tags; t++)
        if ((!cls || E(t)->cls == cls) && link_of(t, by) == owner) return t;
    return 0;
}

#define FOR(t, cls, owner, by) for (int t = find_next(0, cls, owner, by); t; t = find_next(t, cls, owner, by))

static void add_all(list_t *list, int cls, int owner, int by) { FOR(t, cls, owner, by) add(list, t); }

static int face_of_fin(int fin) { return E(E(fin)->up)->up; }

static void loop_edges(int loop, list_t *edges) { FOR(fin, PK_CLASS_fin, loop, BY_UP) add(edges, E(fin)->geom); }

static void face_edges(int face, list_t *edges) { FOR(loop, PK_CLASS_loop, face, BY_UP) loop_edges(loop, edges); }

static void edge_faces(int edge, list_t *faces) { FOR(fin, PK_CLASS_fin, edge, BY_GEOM) add(faces, face_of_fin(fin)); }

static void loop_vertices(int loop, list_t *vertices)
{
    FOR(fin, PK_CLASS_fin, loop, BY_UP) {
        add(vertices, E(E(fin)->geom)->vertex[0]);
        add(vertices, E(E(fin)->geom)->vertex[1]);
    }
}

static void face_vertices(int face, list_t *vertices) { FOR(loop, PK_CLASS_loop, face, BY_UP) loop_vertices(loop, vertices); }

static void vertex_faces(int vertex, list_t *faces)
{
    FOR(face, PK_CLASS_face, E(vertex)->part, BY_PART) {
        list_t vertices = { 0 };
        face_vertices(face, &vertices);
        if (has(&vertices, vertex)) add(faces, face);
        free(vertices.tags);
    }
}

/* Hands back the entities that 'walk' finds from tag, once tag is of class cls. */
#define WALK(name, cls, walk) \
    int name(int tag, int *n, int **tags) \
    { CHECK(tag, cls); list_t list_ = { 0 }; walk(tag, &list_); return give(&list_, n, tags); }
#define PART_OF(name, cls) \
    int name(int tag, int *body) { CHECK(tag, cls); *body = E(tag)->part; return no_errors; }

/* ---- bodies ---- */

#define BODY_ALL(what, cls) \
    static void body_##what(int body, list_t *list) { add_all(list, cls, body, BY_PART); } \
    WALK(PK_BODY_ask_##what, PK_CLASS_body, body_##what)
BODY_ALL(faces, PK_CLASS_face)
BODY_ALL(edges, PK_CLASS_edge)
BODY_ALL(loops, PK_CLASS_loop)
BODY_ALL(fins, PK_CLASS_fin)
BODY_ALL(vertices, PK_CLASS_vertex)
BODY_ALL(regions, PK_CLASS_region)
BODY_ALL(shells, PK_CLASS_shell)
/* Each shell of the stand-in's bodies is a connected component of its own. */
WALK(PK_BODY_ask_components, PK_CLASS_body, body_shells)

int PK_BODY_ask_first_face(int body, int *face)
{
    CHECK(body, PK_CLASS_body);
    *face = find_next(0, PK_CLASS_face, body, BY_PART);
    return no_errors;
}

int PK_BODY_ask_first_edge(int body, int *edge)
{
    CHECK(body, PK_CLASS_body);
    *edge = find_next(0, PK_CLASS_edge, body, BY_PART);
    return no_errors;
}

/* The stand-in makes no compound bodies: no body has children or a parent. */
int PK_BODY_ask_children(int body, const void *options, int *n_children, int **children)
{
    (void)options;
    CHECK(body, PK_CLASS_body);
    *n_children = 0;
    *children = NULL;
    return no_errors;
}

int PK_BODY_ask_parent(int body, const void *options, int *parent)
{
    (void)options;
    CHECK(body, PK_CLASS_body);
    *parent = 0;
    return no_errors;
}

/* ---- faces ---- */

PART_OF(PK_FACE_ask_body, PK_CLASS_face)
WALK(PK_FACE_ask_edges, PK_CLASS_face, face_edges)
WALK(PK_FACE_ask_vertices, PK_CLASS_face, face_vertices)
static void face_loops(int face, list_t *loops) { add_all(loops, PK_CLASS_loop, face, BY_UP); }
WALK(PK_FACE_ask_loops, PK_CLASS_face, face_loops)

int PK_FACE_ask_first_loop(int face, int *loop)
{
    CHECK(face, PK_CLASS_face);
    *loop = find_next(0, PK_CLASS_loop, face, BY_UP);
    return no_errors;
}

int PK_FACE_ask_next_in_body(int face, int *next)
{
    CHECK(face, PK_CLASS_face);
    *next = find_next(face, PK_CLASS_face, E(face)->part, BY_PART);
    return no_errors;
}

int PK_FACE_ask_surf(int face, int *surf)
{
    CHECK(face, PK_CLASS_face);
    *surf = E(face)->geom;
    return no_errors;
}

int PK_FACE_ask_oriented_surf(int face, int *surf, PK_LOGICAL_t *reversed)
{
    CHECK(face, PK_CLASS_face);
    *surf = E(face)->geom;
    *reversed = !E(face)->sense;
    return no_errors;
}

/* The stand-in's bodies hold their faces in one shell, so both sides of a face lie in it. */
int PK_FACE_ask_shells(int face, int shells[2])
{
    CHECK(face, PK_CLASS_face);
    shells[0] = shells[1] = E(face)->up;
    return no_errors;
}

int PK_FACE_find_edges_common(int face_1, int face_2, int *n_edges, int **edges)
{
    CHECK(face_1, PK_CLASS_face);
    CHECK(face_2, PK_CLASS_face);
    list_t edges_1 = { 0 }, edges_2 = { 0 }, common = { 0 };
    face_edges(face_1, &edges_1);
    face_edges(face_2, &edges_2);
    for (int i = 0; i < edges_1.n; i++)
        if (has(&edges_2, edges_1.tags[i])) add(&common, edges_1.tags[i]);
    free(edges_1.tags);
    free(edges_2.tags);
    return give(&common, n_edges, edges);
}

int PK_FACE_ask_faces_adjacent(int n_faces, const int *faces, const PK_FACE_ask_faces_adjacent_o_t *options,
                               int *n_adjacent, int **adjacent)
{
    for (int i = 0; i < n_faces; i++) CHECK(faces[i], PK_CLASS_face);
    list_t given = { 0 }, near = { 0 }, result = { 0 };
    for (int i = 0; i < n_faces; i++) {
        add(&given, faces[i]);
        list_t edges = { 0 }, vertices = { 0 };
        face_edges(faces[i], &edges);
        for (int j = 0; j < edges.n; j++) edge_faces(edges.tags[j], &near);
        if (options->include_vertex_connected) {
            face_vertices(faces[i], &vertices);
            for (int j = 0; j < vertices.n; j++) vertex_faces(vertices.tags[j], &near);
        }
        free(edges.tags);
        free(vertices.tags);
    }
    for (int i = 0; i < near.n; i++)
        if (!has(&given, near.tags[i])) add(&result, near.tags[i]);
    free(given.tags);
    free(near.tags);
    return give(&result, n_adjacent, adjacent);
}

/* ---- loops ---- */

PART_OF(PK_LOOP_ask_body, PK_CLASS_loop)
static void loop_fins(int loop, list_t *fins) { add_all(fins, PK_CLASS_fin, loop, BY_UP); }
WALK(PK_LOOP_ask_fins, PK_CLASS_loop, loop_fins)
WALK(PK_LOOP_ask_edges, PK_CLASS_loop, loop_edges)
WALK(PK_LOOP_ask_vertices, PK_CLASS_loop, loop_vertices)

int PK_LOOP_ask_face(int loop, int *face)
{
    CHECK(loop, PK_CLASS_loop);
    *face = E(loop)->up;
    return no_errors;
}

int PK_LOOP_ask_first_fin(int loop, int *fin)
{
    CHECK(loop, PK_CLASS_loop);
    *fin = find_next(0, PK_CLASS_fin, loop, BY_UP);
    return no_errors;
}

int PK_LOOP_ask_next_in_face(int loop, int *next)
{
    CHECK(loop, PK_CLASS_loop);
    *next = find_next(loop, PK_CLASS_loop, E(loop)->up, BY_UP);
    return no_errors;
}

int PK_LOOP_is_isolated(int loop, PK_LOGICAL_t *is_isolated)
{
    CHECK(loop, PK_CLASS_loop);
    *is_isolated = !find_next(0, PK_CLASS_fin, loop, BY_UP);
    return no_errors;
}

/* On a cylinder or cone face the stand-in's loops ring the axis, so they wind; a plane face of its
   bodies has one loop, its outer one. */
static int loop_type(int loop)
{
    int surf_class = E(E(E(loop)->up)->geom)->cls;
    return surf_class == PK_CLASS_cyl || surf_class == PK_CLASS_cone ? PK_LOOP_type_winding_c : PK_LOOP_type_outer_c;
}

int PK_LOOP_ask_type(int loop, int *type)
{
    CHECK(loop, PK_CLASS_loop);
    *type = loop_type(loop);
    return no_errors;
}

int PK_FACE_find_outer_loop(int face, const void *options, int *outer_loop)
{
    (void)options;
    CHECK(face, PK_CLASS_face);
    *outer_loop = 0;
    FOR(loop, PK_CLASS_loop, face, BY_UP)
        if (loop_type(loop) == PK_LOOP_type_outer_c) {
            *outer_loop = loop;
            break;
        }
    return no_errors;
}

/* ---- edges ---- */

PART_OF(PK_EDGE_ask_body, PK_CLASS_edge)
WALK(PK_EDGE_ask_faces, PK_CLASS_edge, edge_faces)
static void edge_fins(int edge, list_t *fins) { add_all(fins, PK_CLASS_fin, edge, BY_GEOM); }
WALK(PK_EDGE_ask_fins, PK_CLASS_edge, edge_fins)
static void edge_shells(int edge, list_t *shells) { FOR(fin, PK_CLASS_fin, edge, BY_GEOM) add(shells, E(face_of_fin(fin))->up); }
WALK(PK_EDGE_ask_shells, PK_CLASS_edge, edge_shells)

int PK_EDGE_ask_curve(int edge, int *curve)
{
    CHECK(edge, PK_CLASS_edge);
    *curve = E(edge)->geom;
    return no_errors;
}

/* The stand-in's edges are exact, so none has a nominal curve. */
int PK_EDGE_ask_curve_nmnl(int edge, int *curve)
{
    CHECK(edge, PK_CLASS_edge);
    *curve = 0;
    return no_errors;
}

int PK_EDGE_ask_next_in_body(int edge, int *next)
{
    CHECK(edge, PK_CLASS_edge);
    *next = find_next(edge, PK_CLASS_edge, E(edge)->part, BY_PART);
    return no_errors;
}

int PK_EDGE_ask_precision(int edge, double *precision)
{
    CHECK(edge, PK_CLASS_edge);
    *precision = E(edge)->precision;
    return no_errors;
}

int PK_EDGE_ask_vertices(int edge, int vertices[2])
{
    CHECK(edge, PK_CLASS_edge);
    vertices[0] = E(edge)->vertex[0];
    vertices[1] = E(edge)->vertex[1];
    return no_errors;
}

int PK_EDGE_ask_type(int edge, PK_EDGE_ask_type_t *type)
{
    CHECK(edge, PK_CLASS_edge);
    const int *v = E(edge)->vertex;
    int n_fins = 0;
    FOR(fin, PK_CLASS_fin, edge, BY_GEOM) n_fins++;
    type->vertex_type = !v[0] && !v[1] ? PK_EDGE_ring_c : v[0] == v[1] ? PK_EDGE_closed_c : PK_EDGE_open_c;
    type->fins_type = n_fins == 0 ? PK_EDGE_wireframe_c : n_fins == 1 ? PK_EDGE_laminar_c
                    : n_fins == 2 ? PK_EDGE_normal_c : PK_EDGE_general_c;
    type->enclosure = n_fins ? PK_enclosure_on_c : PK_enclosure_outside_c;
    return no_errors;
}

/* The outward normal at a point of a surface that an edge bounds: a plane, or a cone or cylinder
   (a cylinder holds semi-angle 0 in r2); the stand-in's spheres and tori have no edges. */
static void surf_normal(int surf, const double *p, double *n)
{
    const entity_t *s = E(surf);
    double d[3], radial[3];
    for (int i = 0; i < 3; i++) d[i] = p[i] - s->loc[i];
    double along = dot(d, s->axis);
    for (int i = 0; i < 3; i++) radial[i] = d[i] - along * s->axis[i];
    double r = norm(radial);
    for (int i = 0; i < 3; i++)
        n[i] = s->cls == PK_CLASS_plane ? s->axis[i] : cos(s->r2) * radial[i] / r - sin(s->r2) * s->axis[i];
}

/* At the point of a fin's edge at its curve's parameter 0: the outward normal of the fin's face,
   and the direction from the edge into the face, which lies left of the fin seen from outside. */
static void fin_frame(int fin, double *normal, double *into_face)
{
    int face = face_of_fin(fin);
    const entity_t *circle = E(E(E(fin)->geom)->geom);
    double p[3], tangent[3];
    cross(circle->axis, circle->ref, tangent);
    for (int i = 0; i < 3; i++) {
        p[i] = circle->loc[i] + circle->r1 * circle->ref[i];
        tangent[i] *= E(fin)->sense ? 1 : -1;
    }
    surf_normal(E(face)->geom, p, normal);
    for (int i = 0; i < 3; i++) normal[i] *= E(face)->sense ? 1 : -1;
    cross(normal, tangent, into_face);
}

/* Two faces meet convex where the second turns away below the first's tangent plane, smooth where
   their normals are within the angle tolerance (or the angular precision). */
int PK_EDGE_ask_convexity(int edge, const PK_EDGE_ask_convexity_o_t *options, int *convexity)
{
    CHECK(edge, PK_CLASS_edge);
    list_t fins = { 0 };
    edge_fins(edge, &fins);
    if (fins.n != 2) {
        free(fins.tags);
        return bad_value;
    }
    double n1[3], into1[3], n2[3], into2[3];
    fin_frame(fins.tags[0], n1, into1);
    fin_frame(fins.tags[1], n2, into2);
    free(fins.tags);
    double turn = dot(n1, into2), angle = acos(fmax(-1, fmin(1, dot(n1, n2))));
    double tolerance = options->have_angle_tol ? options->angle_tol : ANGULAR_PRECISION;
    if (angle <= tolerance)
        *convexity = fabs(turn) <= ANGULAR_PRECISION ? PK_EDGE_convexity_smooth_flat_c
                   : turn < 0 ? PK_EDGE_convexity_smooth_convex_c : PK_EDGE_convexity_smooth_concave_c;
    else
        *convexity = turn < 0 ? PK_EDGE_convexity_convex_c : PK_EDGE_convexity_concave_c;
    return no_errors;
}

/* ---- vertices ---- */

PART_OF(PK_VERTEX_ask_body, PK_CLASS_vertex)
WALK(PK_VERTEX_ask_faces, PK_CLASS_vertex, vertex_faces)

/* Every loop of the stand-in's bodies has fins, so no vertex has an isolated loop. */
int PK_VERTEX_ask_isolated_loops(int vertex, int *n_loops, int **loops)
{
    CHECK(vertex, PK_CLASS_vertex);
    *n_loops = 0;
    *loops = NULL;
    return no_errors;
}

/* An acorn vertex lies in its shell; other vertices in the shells of their faces. */
static void vertex_shells(int vertex, list_t *shells)
{
    list_t faces = { 0 };
    add(shells, E(vertex)->up);
    vertex_faces(vertex, &faces);
    for (int i = 0; i < faces.n; i++) add(shells, E(faces.tags[i])->up);
    free(faces.tags);
}
WALK(PK_VERTEX_ask_shells, PK_CLASS_vertex, vertex_shells)

int PK_VERTEX_ask_point(int vertex, int *point)
{
    CHECK(vertex, PK_CLASS_vertex);
    *point = E(vertex)->geom;
    return no_errors;
}

int PK_VERTEX_ask_precision(int vertex, double *precision)
{
    CHECK(vertex, PK_CLASS_vertex);
    *precision = E(vertex)->precision;
    return no_errors;
}

/* A vertex is no more precise than the session. */
int PK_VERTEX_set_precision(int vertex, double precision)
{
    CHECK(vertex, PK_CLASS_vertex);
    if (precision < LINEAR_PRECISION) return bad_value;
    E(vertex)->precision = precision;
    return no_errors;
}

/* ---- geometry in bodies ---- */

static int check_surf(int surf)
{
    CHECK(surf, 0);
    return is_surf_class(E(surf)->cls) ? no_errors : wrong_entity;
}

int PK_SURF_ask_faces(int surf, int *n_faces, int **faces)
{
    int err = check_surf(surf);
    if (err) return err;
    list_t list = { 0 };
    add_all(&list, PK_CLASS_face, surf, BY_GEOM);
    return give(&list, n_faces, faces);
}

int PK_SURF_ask_part(int surf, int *part)
{
    int err = check_surf(surf);
    if (err) return err;
    *part = E(surf)->part;
    return no_errors;
}

PART_OF(PK_POINT_ask_part, PK_CLASS_point)

int PK_POINT_ask_vertex(int point, int *vertex)
{
    CHECK(point, PK_CLASS_point);
    *vertex = find_next(0, PK_CLASS_vertex, point, BY_GEOM);
    return no_errors;
}

/* ---- making bodies ---- */

static int new_topol(int cls, int body, int up, int geom, int sense)
{
    int tag = new_entity(cls);
    E(tag)->part = body;
    E(tag)->up = up;
    E(tag)->geom = geom;
    E(tag)->sense = sense;
    E(tag)->precision = LINEAR_PRECISION;
    return tag;
}

/* Geometry joins the body; geometry that another body holds is copied first. */
static int attach(int geom, int body)
{
    if (E(geom)->part) geom = copy_entity(geom);
    E(geom)->part = body;
    return geom;
}

/* A body with the infinite void region and, for a solid, a solid region holding its one shell. */
static int new_body(int solid, int *shell)
{
    int body = new_entity(PK_CLASS_body);
    E(body)->part = body;
    int region = new_topol(PK_CLASS_region, body, body, 0, 0);
    if (solid) region = new_topol(PK_CLASS_region, body, body, 0, 1);
    *shell = new_topol(PK_CLASS_shell, body, region, 0, 0);
    return body;
}

/* A new plane or circle of the body, square to the axis of the surface at v along it. */
static int new_cross_section(int cls, int body, int surf, double v, double sign, double radius)
{
    int tag = new_entity(cls);
    entity_t *e = E(tag), *s = E(surf);
    for (int i = 0; i < 3; i++) {
        e->loc[i] = s->loc[i] + v * s->axis[i];
        e->axis[i] = sign * s->axis[i];
        e->ref[i] = s->ref[i];
    }
    e->r1 = radius;
    e->part = body;
    return tag;
}

/* The solid of a cylinder or cone between v = low and v = high along its axis: the side face on
   the surface, an end face on a new plane at each end, whose outward normals point away from the
   solid, and a ring edge on a new circle where each end face meets the side. Each ring has a fin
   in a loop of the side face and one in the end face's loop, running opposite ways. */
static int make_revolved_body(int surf, double low, double high, double r_low, double r_high, int *body_out)
{
    int shell, body = new_body(1, &shell);
    surf = attach(surf, body);
    int side = new_topol(PK_CLASS_face, body, shell, surf, 1), ends[2], edges[2];
    for (int i = 0; i < 2; i++) {
        int plane = new_cross_section(PK_CLASS_plane, body, surf, i ? high : low, i ? 1 : -1, 0);
        ends[i] = new_topol(PK_CLASS_face, body, shell, plane, 1);
    }
    for (int i = 0; i < 2; i++) {
        int circle = new_cross_section(PK_CLASS_circle, body, surf, i ? high : low, 1, i ? r_high : r_low);
        edges[i] = new_topol(PK_CLASS_edge, body, 0, circle, 0);
    }
    for (int i = 0; i < 2; i++) {
        new_topol(PK_CLASS_fin, body, new_topol(PK_CLASS_loop, body, side, 0, 0), edges[i], !i);
        new_topol(PK_CLASS_fin, body, new_topol(PK_CLASS_loop, body, ends[i], 0, 0), edges[i], i);
    }
    *body_out = body;
    return no_errors;
}

int PK_CYL_make_solid_body(int cyl, PK_INTERVAL_t range, int *body)
{
    CHECK(cyl, PK_CLASS_cyl);
    if (!(range.low < range.high)) return bad_value;
    return make_revolved_body(cyl, range.low, range.high, E(cyl)->r1, E(cyl)->r1, body);
}

/* The cone's radius grows along its axis; a range whose low end reaches the apex is refused. */
int PK_CONE_make_solid_body(int cone, PK_INTERVAL_t range, int *body)
{
    CHECK(cone, PK_CLASS_cone);
    double r_low = E(cone)->r1 + range.low * tan(E(cone)->r2), r_high = E(cone)->r1 + range.high * tan(E(cone)->r2);
    if (!(range.low < range.high) || r_low <= LINEAR_PRECISION) return bad_value;
    return make_revolved_body(cone, range.low, range.high, r_low, r_high, body);
}

/* A closed surface bounds a solid with one face and no loops, edges or vertices. */
static int make_closed_body(int surf, int *body_out)
{
    int shell, body = new_body(1, &shell);
    new_topol(PK_CLASS_face, body, shell, attach(surf, body), 1);
    *body_out = body;
    return no_errors;
}

int PK_SPHERE_make_solid_body(int sphere, int *body)
{
    CHECK(sphere, PK_CLASS_sphere);
    return make_closed_body(sphere, body);
}

int PK_TORUS_make_solid_body(int torus, int *body)
{
    CHECK(torus, PK_CLASS_torus);
    return make_closed_body(torus, body);
}

/* A minimum body: the void region, and in it a shell of one vertex on the point. */
int PK_POINT_make_minimum_body(int point, int *body)
{
    CHECK(point, PK_CLASS_point);
    int shell;
    *body = new_body(0, &shell);
    new_topol(PK_CLASS_vertex, *body, shell, attach(point, *body), 0);
    return no_errors;
}

/* Copies every entity of the body in table order, then points the copies' links at the copies. */
static int copy_body(int body)
{
    list_t originals = { 0 };
    add_all(&originals, 0, body, BY_PART);
    int first = n_tags + 1, copy = 0;
    for (int i = 0; i < originals.n; i++) copy_entity(originals.tags[i]);
    for (int i = 0; i < originals.n; i++) {
        int *links[] = { &E(first + i)->part, &E(first + i)->up, &E(first + i)->geom,
                         &E(first + i)->vertex[0], &E(first + i)->vertex[1] };
        int from[] = { body, E(originals.tags[i])->up, E(originals.tags[i])->geom,
                       E(originals.tags[i])->vertex[0], E(originals.tags[i])->vertex[1] };
        for (int k = 0; k < 5; k++)
            for (int j = 0; j < originals.n; j++)
                if (from[k] == originals.tags[j]) *links[k] = first + j;
        if (originals.tags[i] == body) copy = first + i;
    }
    free(originals.tags);
    return copy;
}
