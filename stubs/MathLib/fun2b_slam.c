/* Stand-in for the maker's native MathLib.dll: the slam_* functions of ModuleFun2.vb, written
   for real: SO3 handles (quaternion [w x y z], rotation vector, 3x3 row-major R, left/right
   Jacobians and their inverses), the left update of a rotation vector, the 2D-to-2D epipolar
   ("pole") constraint handle, and the coordinate conversions WGS84 LLA [lat lon h] <-> ECEF <->
   ENU, GCJ02/BD09 [lon lat h], and the geodesic distance (Vincenty) on the ellipsoid (a, e). */
#include "mathlib.h"
#include <stdlib.h>
#include <string.h>

static void hat(const double *v, double *K)
{
    K[0] = 0; K[1] = -v[2]; K[2] = v[1];
    K[3] = v[2]; K[4] = 0; K[5] = -v[0];
    K[6] = -v[1]; K[7] = v[0]; K[8] = 0;
}
static void mul3(const double *A, const double *B, double *C)
{
    double T[9];
    for (int i = 0; i < 3; i++)
        for (int j = 0; j < 3; j++)
            T[i * 3 + j] = A[i * 3] * B[j] + A[i * 3 + 1] * B[3 + j] + A[i * 3 + 2] * B[6 + j];
    memcpy(C, T, sizeof T);
}
/* I + a K + b K^2 */
static void poly3(const double *v, double a, double b, double *M)
{
    double K[9], K2[9];
    hat(v, K); mul3(K, K, K2);
    for (int i = 0; i < 9; i++) M[i] = (i % 4 == 0) + a * K[i] + b * K2[i];
}
static void expso3(const double *v, double *R)
{
    double th = sqrt(v[0] * v[0] + v[1] * v[1] + v[2] * v[2]), a, b;
    if (th < 1e-8) { a = 1 - th * th / 6; b = 0.5 - th * th / 24; }
    else { a = sin(th) / th; b = (1 - cos(th)) / (th * th); }
    poly3(v, a, b, R);
}
static void r2q(const double *r, double *q)
{
    double tr = r[0] + r[4] + r[8], s;
    if (tr > 0) { s = sqrt(tr + 1) * 2; q[0] = s / 4; q[1] = (r[7] - r[5]) / s; q[2] = (r[2] - r[6]) / s; q[3] = (r[3] - r[1]) / s; }
    else if (r[0] > r[4] && r[0] > r[8]) { s = sqrt(1 + r[0] - r[4] - r[8]) * 2; q[0] = (r[7] - r[5]) / s; q[1] = s / 4; q[2] = (r[1] + r[3]) / s; q[3] = (r[2] + r[6]) / s; }
    else if (r[4] > r[8]) { s = sqrt(1 + r[4] - r[0] - r[8]) * 2; q[0] = (r[2] - r[6]) / s; q[1] = (r[1] + r[3]) / s; q[2] = s / 4; q[3] = (r[5] + r[7]) / s; }
    else { s = sqrt(1 + r[8] - r[0] - r[4]) * 2; q[0] = (r[3] - r[1]) / s; q[1] = (r[2] + r[6]) / s; q[2] = (r[5] + r[7]) / s; q[3] = s / 4; }
    if (q[0] < 0) for (int i = 0; i < 4; i++) q[i] = -q[i];
}
static void q2r(const double *q0, double *r)
{
    double n = sqrt(q0[0] * q0[0] + q0[1] * q0[1] + q0[2] * q0[2] + q0[3] * q0[3]);
    if (n == 0) n = 1;
    double w = q0[0] / n, x = q0[1] / n, y = q0[2] / n, z = q0[3] / n;
    r[0] = 1 - 2 * (y * y + z * z); r[1] = 2 * (x * y - w * z); r[2] = 2 * (x * z + w * y);
    r[3] = 2 * (x * y + w * z); r[4] = 1 - 2 * (x * x + z * z); r[5] = 2 * (y * z - w * x);
    r[6] = 2 * (x * z - w * y); r[7] = 2 * (y * z + w * x); r[8] = 1 - 2 * (x * x + y * y);
}
static void q2v(const double *q, double *v)
{
    double s = sqrt(q[1] * q[1] + q[2] * q[2] + q[3] * q[3]), w = q[0], sg = w < 0 ? -1 : 1;
    double th = 2 * atan2(s, fabs(w)), f = s < 1e-12 ? 2 / (fabs(w) > 0 ? fabs(w) : 1) : th / s;
    for (int i = 0; i < 3; i++) v[i] = sg * q[i + 1] * f;
}
static void logso3(const double *R, double *v) { double q[4]; r2q(R, q); q2v(q, v); }
/* Jacobian of SO3 at rotation vector v: sg=+1 left, -1 right; inv: its inverse */
static void jac(const double *v0, int sg, int inv, double *J)
{
    double v[3] = {sg * v0[0], sg * v0[1], sg * v0[2]}, th = sqrt(v[0] * v[0] + v[1] * v[1] + v[2] * v[2]), a, b;
    if (inv) { a = -0.5; b = th < 1e-5 ? 1.0 / 12 : 1 / (th * th) - (1 + cos(th)) / (2 * th * sin(th)); }
    else if (th < 1e-5) { a = 0.5; b = 1.0 / 6; }
    else { a = (1 - cos(th)) / (th * th); b = (th - sin(th)) / (th * th * th); }
    poly3(v, a, b, J);
}

/* ---- SO3 handle: a malloc'd 3x3 matrix (freed by api_FreeHandle) ---- */
typedef struct { double R[9]; } so3_t;
API void *slam_SO3_create(void)
{
    so3_t *s = calloc(1, sizeof *s);
    s->R[0] = s->R[4] = s->R[8] = 1;
    return s;
}
API void slam_SO3_setByQuaternion(void *h, double *q) { q2r(q, ((so3_t *)h)->R); }
API void slam_SO3_setByAxis(void *h, double *v) { expso3(v, ((so3_t *)h)->R); }
API void slam_SO3_setByR(void *h, double *R)
{   /* re-orthonormalise through the quaternion */
    double q[4]; r2q(R, q); q2r(q, ((so3_t *)h)->R);
}
API void slam_SO3_toQuaternion(void *h, double *q) { r2q(((so3_t *)h)->R, q); }
API void slam_SO3_toAxis(void *h, double *v) { logso3(((so3_t *)h)->R, v); }
API void slam_SO3_toR(void *h, double *R) { memcpy(R, ((so3_t *)h)->R, 9 * sizeof(double)); }
API void slam_SO3_updateLeftDx(void *h, double *dx)
{
    double E[9]; so3_t *s = h;
    expso3(dx, E); mul3(E, s->R, s->R);
}
static void so3jac(void *h, int sg, int inv, double *J) { double v[3]; logso3(((so3_t *)h)->R, v); jac(v, sg, inv, J); }
API void slam_SO3_leftJacobi(void *h, double *J) { so3jac(h, 1, 0, J); }
API void slam_SO3_rightJacobi(void *h, double *J) { so3jac(h, -1, 0, J); }
API void slam_SO3_invLeftJacobi(void *h, double *J) { so3jac(h, 1, 1, J); }
API void slam_SO3_invRightJacobi(void *h, double *J) { so3jac(h, -1, 1, J); }

/* newX = log(exp(dx) exp(x)) for rotation vectors x, dx */
API void slam_UpdateLeftDx(double *x, double *dx, double *newX)
{
    double A[9], B[9];
    expso3(x, A); expso3(dx, B); mul3(B, A, A); logso3(A, newX);
}

/* ---- 2D-to-2D epipolar constraint: for pixel pairs (p1, p2) with x1 = K1^-1 [p1 1],
   x2 = K2^-1 [p2 1] and T12 = (R, t) taking frame-2 points into frame 1, the residual is
   sqrt(w) x1 . (t x R x2). The update is left on R (exp(dphi) R) and additive on t, with |t| kept
   at its initial length (the constraint does not see the scale). One malloc'd block. ---- */
typedef struct { int n; double R[9], t[3], tn; double d[]; } pc_t; /* d: x1[3n], x2[3n], w[n] */
static void inv3(const double *m, double *o)
{
    double d = m[0] * (m[4] * m[8] - m[5] * m[7]) - m[1] * (m[3] * m[8] - m[5] * m[6]) + m[2] * (m[3] * m[7] - m[4] * m[6]);
    o[0] = (m[4] * m[8] - m[5] * m[7]) / d; o[1] = (m[2] * m[7] - m[1] * m[8]) / d; o[2] = (m[1] * m[5] - m[2] * m[4]) / d;
    o[3] = (m[5] * m[6] - m[3] * m[8]) / d; o[4] = (m[0] * m[8] - m[2] * m[6]) / d; o[5] = (m[2] * m[3] - m[0] * m[5]) / d;
    o[6] = (m[3] * m[7] - m[4] * m[6]) / d; o[7] = (m[1] * m[6] - m[0] * m[7]) / d; o[8] = (m[0] * m[4] - m[1] * m[3]) / d;
}
static void cross(const double *a, const double *b, double *c)
{
    double t[3] = {a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0]};
    memcpy(c, t, sizeof t);
}
static double dot(const double *a, const double *b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
static void mv(const double *M, const double *x, double *y)
{
    double t[3]; for (int i = 0; i < 3; i++) t[i] = dot(M + 3 * i, x);
    memcpy(y, t, sizeof t);
}
API void *slam_CreatePoleConstraint2DTo2D(double *K1, double *K2, double *R, double *t, double *p1, double *p2, double *w, int32_t n)
{
    if (n < 0) n = 0;
    pc_t *c = malloc(sizeof *c + sizeof(double) * 7 * (size_t)n);
    double I1[9], I2[9];
    c->n = n; memcpy(c->R, R, sizeof c->R); memcpy(c->t, t, sizeof c->t);
    c->tn = sqrt(dot(t, t));
    inv3(K1, I1); inv3(K2, I2);
    for (int i = 0; i < n; i++) {
        double a[3] = {p1[2 * i], p1[2 * i + 1], 1}, b[3] = {p2[2 * i], p2[2 * i + 1], 1};
        mv(I1, a, c->d + 3 * i); mv(I2, b, c->d + 3 * (n + i));
        c->d[6 * n + i] = w[i] > 0 ? w[i] : 0;
    }
    return c;
}
API int32_t slam_PloeCon2DTo2D_calcOptError(void *h, double *e)
{
    pc_t *c = h; double y[3], z[3];
    for (int i = 0; i < c->n; i++) {
        mv(c->R, c->d + 3 * (c->n + i), y); cross(c->t, y, z);
        e[i] = sqrt(c->d[6 * c->n + i]) * dot(c->d + 3 * i, z);
    }
    return c->n;
}
API double slam_PloeCon2DTo2D_getSquaredError(void *h)
{
    pc_t *c = h; double s = 0, *e = malloc(sizeof(double) * (c->n + 1));
    slam_PloeCon2DTo2D_calcOptError(h, e);
    for (int i = 0; i < c->n; i++) s += e[i] * e[i];
    free(e);
    return s;
}
/* n rows of 6: d/d(dphi), d/dt */
API int32_t slam_PloeCon2DTo2D_calcOptJacobi(void *h, double *J)
{
    pc_t *c = h; double y[3];
    for (int i = 0; i < c->n; i++) {
        const double *x1 = c->d + 3 * i; double sw = sqrt(c->d[6 * c->n + i]), ty, xy, *row = J + 6 * i;
        mv(c->R, c->d + 3 * (c->n + i), y);
        ty = dot(c->t, y); xy = dot(x1, y);
        for (int k = 0; k < 3; k++) row[k] = sw * (ty * x1[k] - xy * c->t[k]);
        cross(y, x1, row + 3);
        for (int k = 3; k < 6; k++) row[k] *= sw;
    }
    return c->n * 6;
}
API void slam_PloeCon2DTo2D_calcOptUpdate(void *h, double *dx)
{
    pc_t *c = h; double E[9], tn;
    expso3(dx, E); mul3(E, c->R, c->R);
    for (int k = 0; k < 3; k++) c->t[k] += dx[3 + k];
    tn = sqrt(dot(c->t, c->t));
    if (tn > 0 && c->tn > 0) for (int k = 0; k < 3; k++) c->t[k] *= c->tn / tn;
}
/* v6 = [rotation vector, translation] */
API void slam_PloeCon2DTo2D_setT12(void *h, double *v6)
{
    pc_t *c = h;
    expso3(v6, c->R); memcpy(c->t, v6 + 3, 3 * sizeof(double));
    c->tn = sqrt(dot(c->t, c->t));
}
API void slam_PloeCon2DTo2D_getT12(void *h, double *T)
{
    pc_t *c = h;
    for (int i = 0; i < 3; i++) {
        for (int j = 0; j < 3; j++) T[4 * i + j] = c->R[3 * i + j];
        T[4 * i + 3] = c->t[i];
    }
    T[12] = T[13] = T[14] = 0; T[15] = 1;
}

/* ---- coordinates (degrees, metres) ---- */
#define D2R (M_PI / 180)
static void lla2ecef(const double *p, double *o, double a, double e)
{
    double la = p[0] * D2R, lo = p[1] * D2R, e2 = e * e, N = a / sqrt(1 - e2 * sin(la) * sin(la));
    o[0] = (N + p[2]) * cos(la) * cos(lo);
    o[1] = (N + p[2]) * cos(la) * sin(lo);
    o[2] = (N * (1 - e2) + p[2]) * sin(la);
}
static void ecef2lla(const double *p, double *o, double a, double e)
{
    double e2 = e * e, r = hypot(p[0], p[1]), la = atan2(p[2], r * (1 - e2)), N = a, h = 0;
    for (int k = 0; k < 30; k++) {
        N = a / sqrt(1 - e2 * sin(la) * sin(la));
        double nla = atan2(p[2] + e2 * N * sin(la), r);
        if (fabs(nla - la) < 1e-15) { la = nla; break; }
        la = nla;
    }
    N = a / sqrt(1 - e2 * sin(la) * sin(la));
    h = fabs(cos(la)) > 1e-10 ? r / cos(la) - N : fabs(p[2]) / fabs(sin(la)) - N * (1 - e2);
    o[0] = la / D2R; o[1] = atan2(p[1], p[0]) / D2R; o[2] = h;
}
/* rows of the ECEF->ENU rotation at anchor lat/lon */
static void enurot(const double *anc, double *M)
{
    double la = anc[0] * D2R, lo = anc[1] * D2R, sl = sin(la), cl = cos(la), so = sin(lo), co = cos(lo);
    M[0] = -so; M[1] = co; M[2] = 0;
    M[3] = -sl * co; M[4] = -sl * so; M[5] = cl;
    M[6] = cl * co; M[7] = cl * so; M[8] = sl;
}
static void ecef2enu(const double *anc, const double *p, double *o, double a, double e)
{
    double c[3], M[9], d[3];
    lla2ecef(anc, c, a, e); enurot(anc, M);
    for (int k = 0; k < 3; k++) d[k] = p[k] - c[k];
    mv(M, d, o);
}
static void enu2ecef(const double *anc, const double *p, double *o, double a, double e)
{
    double c[3], M[9];
    lla2ecef(anc, c, a, e); enurot(anc, M);
    for (int k = 0; k < 3; k++) o[k] = c[k] + M[k] * p[0] + M[3 + k] * p[1] + M[6 + k] * p[2];
}
API void slam_coorLLAtoECEF(double *in, double *out, int32_t m, double a, double e) { for (int i = 0; i < m; i++) lla2ecef(in + 3 * i, out + 3 * i, a, e); }
API void slam_coorECEFtoLLA(double *in, double *out, int32_t m, double a, double e) { for (int i = 0; i < m; i++) ecef2lla(in + 3 * i, out + 3 * i, a, e); }
API void slam_coorECEFtoENU(double *anc, double *in, double *out, int32_t m, double a, double e) { for (int i = 0; i < m; i++) ecef2enu(anc, in + 3 * i, out + 3 * i, a, e); }
API void slam_coorENUtoECEF(double *anc, double *in, double *out, int32_t m, double a, double e) { for (int i = 0; i < m; i++) enu2ecef(anc, in + 3 * i, out + 3 * i, a, e); }
API void slam_coorLLAtoENU(double *anc, double *in, double *out, int32_t m, double a, double e)
{
    double c[3];
    for (int i = 0; i < m; i++) { lla2ecef(in + 3 * i, c, a, e); ecef2enu(anc, c, out + 3 * i, a, e); }
}
API void slam_coorENUtoLLA(double *anc, double *in, double *out, int32_t m, double a, double e)
{
    double c[3];
    for (int i = 0; i < m; i++) { enu2ecef(anc, in + 3 * i, c, a, e); ecef2lla(c, out + 3 * i, a, e); }
}
/* WGS84 [lat lon h] -> GCJ02 [lon lat h]: the published offset polynomial about (refLon, refLat) */
static void gcjoff(double lon, double lat, double rlon, double rlat, double a, double e, double *dlon, double *dlat)
{
    double x = lon - rlon, y = lat - rlat, P = M_PI, e2 = e * e;
    double tl = -100 + 2 * x + 3 * y + 0.2 * y * y + 0.1 * x * y + 0.2 * sqrt(fabs(x))
        + (20 * sin(6 * x * P) + 20 * sin(2 * x * P)) * 2 / 3 + (20 * sin(y * P) + 40 * sin(y / 3 * P)) * 2 / 3
        + (160 * sin(y / 12 * P) + 320 * sin(y * P / 30)) * 2 / 3;
    double tn = 300 + x + 2 * y + 0.1 * x * x + 0.1 * x * y + 0.1 * sqrt(fabs(x))
        + (20 * sin(6 * x * P) + 20 * sin(2 * x * P)) * 2 / 3 + (20 * sin(x * P) + 40 * sin(x / 3 * P)) * 2 / 3
        + (150 * sin(x / 12 * P) + 300 * sin(x / 30 * P)) * 2 / 3;
    double rl = lat * D2R, mg = 1 - e2 * sin(rl) * sin(rl), sm = sqrt(mg);
    *dlat = tl * 180 / ((a * (1 - e2)) / (mg * sm) * P);
    *dlon = tn * 180 / (a / sm * cos(rl) * P);
}
API void slam_coorLLAtoGCJ02(double *in, double *out, int32_t m, double rlon, double rlat, double a, double e)
{
    for (int i = 0; i < m; i++) {
        double lat = in[3 * i], lon = in[3 * i + 1], h = in[3 * i + 2], dl, dt;
        gcjoff(lon, lat, rlon, rlat, a, e, &dl, &dt);
        out[3 * i] = lon + dl; out[3 * i + 1] = lat + dt; out[3 * i + 2] = h;
    }
}
API void slam_coorGCJ02toLLA(double *in, double *out, int32_t m, double rlon, double rlat, double a, double e)
{
    for (int i = 0; i < m; i++) {
        double glon = in[3 * i], glat = in[3 * i + 1], h = in[3 * i + 2], lon = glon, lat = glat, dl, dt;
        for (int k = 0; k < 30; k++) {   /* fixed-point inverse of the offset */
            gcjoff(lon, lat, rlon, rlat, a, e, &dl, &dt);
            double nl = glon - dl, nt = glat - dt;
            int done = fabs(nl - lon) < 1e-12 && fabs(nt - lat) < 1e-12;
            lon = nl; lat = nt;
            if (done) break;
        }
        out[3 * i] = lat; out[3 * i + 1] = lon; out[3 * i + 2] = h;
    }
}
#define XPI (M_PI * 3000.0 / 180.0)
API void slam_coorGCJ02ToBD09(double *in, double *out, int32_t m)
{
    for (int i = 0; i < m; i++) {
        double x = in[3 * i], y = in[3 * i + 1], z = sqrt(x * x + y * y) + 0.00002 * sin(y * XPI), th = atan2(y, x) + 0.000003 * cos(x * XPI);
        out[3 * i] = z * cos(th) + 0.0065; out[3 * i + 1] = z * sin(th) + 0.006; out[3 * i + 2] = in[3 * i + 2];
    }
}
API void slam_coorBD09ToGCJ02(double *in, double *out, int32_t m)
{
    for (int i = 0; i < m; i++) {
        double x = in[3 * i] - 0.0065, y = in[3 * i + 1] - 0.006, z = sqrt(x * x + y * y) - 0.00002 * sin(y * XPI), th = atan2(y, x) - 0.000003 * cos(x * XPI);
        out[3 * i] = z * cos(th); out[3 * i + 1] = z * sin(th); out[3 * i + 2] = in[3 * i + 2];
    }
}
/* geodesic distance between two [lat lon h] points (Vincenty inverse; the heights are ignored) */
API double slam_coorDistByLLA(double *pa, double *pb, double a, double e)
{
    double f = 1 - sqrt(1 - e * e), b = a * (1 - f), L = (pb[1] - pa[1]) * D2R;
    double U1 = atan((1 - f) * tan(pa[0] * D2R)), U2 = atan((1 - f) * tan(pb[0] * D2R));
    double sU1 = sin(U1), cU1 = cos(U1), sU2 = sin(U2), cU2 = cos(U2), lam = L, sS = 0, cS = 1, sg = 0, ca2 = 1, c2m = 0;
    for (int k = 0; k < 200; k++) {
        double sl = sin(lam), cl = cos(lam);
        sS = sqrt((cU2 * sl) * (cU2 * sl) + (cU1 * sU2 - sU1 * cU2 * cl) * (cU1 * sU2 - sU1 * cU2 * cl));
        if (sS == 0) return 0;
        cS = sU1 * sU2 + cU1 * cU2 * cl; sg = atan2(sS, cS);
        double sa = cU1 * cU2 * sl / sS;
        ca2 = 1 - sa * sa; c2m = ca2 != 0 ? cS - 2 * sU1 * sU2 / ca2 : 0;
        double C = f / 16 * ca2 * (4 + f * (4 - 3 * ca2)), prev = lam;
        lam = L + (1 - C) * f * sa * (sg + C * sS * (c2m + C * cS * (-1 + 2 * c2m * c2m)));
        if (fabs(lam - prev) < 1e-13) break;
    }
    double u2 = ca2 * (a * a - b * b) / (b * b), A = 1 + u2 / 16384 * (4096 + u2 * (-768 + u2 * (320 - 175 * u2)));
    double B = u2 / 1024 * (256 + u2 * (-128 + u2 * (74 - 47 * u2)));
    double ds = B * sS * (c2m + B / 4 * (cS * (-1 + 2 * c2m * c2m) - B / 6 * c2m * (-3 + 4 * sS * sS) * (-3 + 4 * c2m * c2m)));
    return b * A * (sg - ds);
}
