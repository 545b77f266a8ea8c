/* Stand-in for the maker's native MathLib.dll: the mesh2D_* functions of ModuleFun2.vb, written
   for real: one global 2D mesh (FormMesh2D) of nodes "id, x, y" and elements "id, node ids...",
   read from and written to text files (a title line, a count line, then one record a line; commas
   or blanks separate the numbers), nodes kept sorted by id, ranges and the nearest node. */
#include "mathlib.h"
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int id; double x, y; } mnode;
static mnode *nodes; static int nn;
static int *elem, *eoff, *eid, ne;      /* element k: node positions elem[eoff[k] .. eoff[k+1]) */
static double range_[4], cur_[4];

static int cmpn(const void *a, const void *b) { return ((const mnode *)a)->id - ((const mnode *)b)->id; }
static int findpos(int id)
{
    int lo = 0, hi = nn - 1;
    while (lo <= hi) { int m = (lo + hi) / 2; if (nodes[m].id == id) return m; if (nodes[m].id < id) lo = m + 1; else hi = m - 1; }
    return -1;
}
/* read up to k numbers from a line; returns how many */
static int nums(char *s, double *v, int k)
{
    int n = 0; char *e;
    while (n < k && *s) {
        while (*s && strchr(" \t,;\r\n", *s)) s++;
        if (!*s) break;
        v[n] = strtod(s, &e);
        if (e == s) break;
        n++; s = e;
    }
    return n;
}
static FILE *openskip(const char *f, int startLine)
{
    FILE *fp = fopen(f, "r"); char buf[4096];
    for (int i = 0; fp && i < startLine; i++) if (!fgets(buf, sizeof buf, fp)) break;
    return fp;
}
API uint8_t mesh2D_loadNode(const char *f, int32_t startLine, int32_t nodeSize)
{
    FILE *fp = openskip(f, startLine); char buf[4096]; double v[3];
    if (!fp) return 0;
    free(nodes); nodes = malloc(sizeof(mnode) * (nodeSize > 0 ? nodeSize : 1)); nn = 0;
    ne = 0;
    while (nn < nodeSize && fgets(buf, sizeof buf, fp))
        if (nums(buf, v, 3) == 3) { nodes[nn].id = (int)v[0]; nodes[nn].x = v[1]; nodes[nn].y = v[2]; nn++; }
    fclose(fp);
    qsort(nodes, (size_t)nn, sizeof(mnode), cmpn);
    return nn == nodeSize;
}
API int mesh2D_loadElement(const char *f, int32_t startLine, int32_t elementSize, int32_t nodeSize)
{
    FILE *fp = openskip(f, startLine); char buf[4096]; double v[65];
    if (!fp) return 0;
    if (nodeSize > 64) nodeSize = 64;
    free(elem); free(eoff); free(eid);
    elem = malloc(sizeof(int) * ((size_t)(elementSize > 0 ? elementSize : 1) * nodeSize + 1));
    eoff = malloc(sizeof(int) * ((size_t)(elementSize > 0 ? elementSize : 1) + 1));
    eid = malloc(sizeof(int) * (size_t)(elementSize > 0 ? elementSize : 1));
    ne = 0; eoff[0] = 0;
    while (ne < elementSize && fgets(buf, sizeof buf, fp)) {
        int k = nums(buf, v, nodeSize + 1), ok = k == nodeSize + 1;
        for (int j = 1; ok && j <= nodeSize; j++) ok = findpos((int)v[j]) >= 0;
        if (!ok) continue;
        eid[ne] = (int)v[0];
        for (int j = 1; j <= nodeSize; j++) elem[eoff[ne] + j - 1] = findpos((int)v[j]);
        eoff[ne + 1] = eoff[ne] + nodeSize; ne++;
    }
    fclose(fp);
    return ne == elementSize;
}
API int32_t mesh2D_getNodeSize(void) { return nn; }
API int32_t mesh2D_getElementSize(void) { return ne; }
API void mesh2D_initBuild(void)
{
    range_[0] = range_[2] = HUGE_VAL; range_[1] = range_[3] = -HUGE_VAL;
    for (int i = 0; i < nn; i++) {
        range_[0] = fmin(range_[0], nodes[i].x); range_[1] = fmax(range_[1], nodes[i].x);
        range_[2] = fmin(range_[2], nodes[i].y); range_[3] = fmax(range_[3], nodes[i].y);
    }
    if (!nn) memset(range_, 0, sizeof range_);
    memcpy(cur_, range_, sizeof cur_);
}
API void mesh2D_getRange(double *xy) { memcpy(xy, range_, sizeof range_); }
API void mesh2D_getCurrentRange(double *xy) { memcpy(xy, cur_, sizeof cur_); }
API void mesh2D_setCurrentRange(double *xy)
{
    memcpy(cur_, xy, sizeof cur_);
    if (cur_[0] > cur_[1]) { double t = cur_[0]; cur_[0] = cur_[1]; cur_[1] = t; }
    if (cur_[2] > cur_[3]) { double t = cur_[2]; cur_[2] = cur_[3]; cur_[3] = t; }
}
API void mesh2D_getSortNodePosition(double *x, double *y) { for (int i = 0; i < nn; i++) { x[i] = nodes[i].x; y[i] = nodes[i].y; } }
/* out: [count] then per element: node count, node positions (sorted order), element id */
API int32_t mesh2D_getAllElementNodeID(int32_t *out)
{
    int k = 1;
    out[0] = ne;
    for (int e = 0; e < ne; e++) {
        out[k++] = eoff[e + 1] - eoff[e];
        for (int j = eoff[e]; j < eoff[e + 1]; j++) out[k++] = elem[j];
        out[k++] = eid[e];
    }
    return ne;
}
API int32_t mesh2D_findNearestNodeID(double x, double y, double *dist)
{
    int best = -1; double d = HUGE_VAL;
    for (int i = 0; i < nn; i++) { double t = hypot(nodes[i].x - x, nodes[i].y - y); if (t < d) { d = t; best = i; } }
    *dist = best < 0 ? HUGE_VAL : d;
    return best < 0 ? -1 : nodes[best].id;
}
API uint8_t mesh2D_getNodeIndex(int32_t *ids, int32_t n, int32_t *out)
{
    int ok = 1;
    for (int i = 0; i < n; i++) { out[i] = findpos(ids[i]); if (out[i] < 0) ok = 0; }
    return ok;
}
API uint8_t mesh2D_saveNode(const char *f)
{
    FILE *fp = fopen(f, "w");
    if (!fp) return 0;
    fprintf(fp, "node\n%d\n", nn);
    for (int i = 0; i < nn; i++) fprintf(fp, "%d, %.17g, %.17g\n", nodes[i].id, nodes[i].x, nodes[i].y);
    return fclose(fp) == 0;
}
API uint8_t mesh2D_saveElement(const char *f)
{
    FILE *fp = fopen(f, "w");
    if (!fp) return 0;
    fprintf(fp, "element\n%d\n", ne);
    for (int e = 0; e < ne; e++) {
        fprintf(fp, "%d", eid[e]);
        for (int j = eoff[e]; j < eoff[e + 1]; j++) fprintf(fp, ", %d", nodes[elem[j]].id);
        fputc('\n', fp);
    }
    return fclose(fp) == 0;
}
