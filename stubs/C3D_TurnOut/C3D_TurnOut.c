/* Stand-in for C3D_TurnOut.arx, the native companion add-in of the switch tables (007_c3dswitchtable).
 * It keeps the turnouts of an alignment at their chainage: UpdateTurnOuts(handle, 0) projects the
 * insertion point (start point) of every turnout line whose C3D_TO_MAIN_AXIS names the alignment
 * onto the alignment's path, writes the new station to C3D_TO_STAT and returns how many changed.
 * Like an ARX it works on the drawing through the host: the host hands it its calls with
 * acrxEntryPoint(kInitAppMsg, table) when it loads it (stubs/AutoCAD, TurnOutArx.cs). */
#include <math.h>
#include <stdlib.h>
#include <string.h>

#define MAXV 4096

typedef struct {
    long long (*next)(long long h);                                     /* next model-space entity after h (0: first), 0 at the end */
    int (*xdata)(long long h, const char *app, double *real, char *str, int cap); /* type code of the app's first value, 0 without */
    int (*setReal)(long long h, const char *app, double value);
    int (*path)(long long h, double *xy, int cap, double *startStation); /* vertices of a line or an alignment, their count */
    int (*name)(long long h, char *buf, int cap);                      /* alignment name, 0 when h is no alignment */
} host_calls;

static host_calls host;

int acrxEntryPoint(int msg, const host_calls *calls)
{
    if (msg == 1 && calls != NULL) host = *calls; /* kInitAppMsg */
    if (msg == 2) memset(&host, 0, sizeof host);   /* kUnloadAppMsg */
    return 0;
}

/* Station of point (x, y) on the path: start station plus the length up to its nearest point. */
static double station_on(const double *xy, int n, double start, double x, double y)
{
    double best = INFINITY, station = start, run = 0;
    for (int i = 0; i + 1 < n; i++) {
        double ax = xy[2 * i], ay = xy[2 * i + 1], dx = xy[2 * i + 2] - ax, dy = xy[2 * i + 3] - ay;
        double len = sqrt(dx * dx + dy * dy), t = 0;
        if (len > 0) t = ((x - ax) * dx + (y - ay) * dy) / (len * len);
        if (t < 0) t = 0;
        if (t > 1) t = 1;
        double px = ax + t * dx - x, py = ay + t * dy - y, d = px * px + py * py;
        if (d < best) { best = d; station = start + run + t * len; }
        run += len;
    }
    return station;
}

/* axid: the alignment's handle in hexadecimal. erase: nonzero when the alignment is being erased;
 * the turnouts then keep their data and nothing is counted. Returns the count of turnouts changed,
 * -1 when the host has not loaded the add-in or the handle is no alignment. */
int UpdateTurnOuts(const char *axid, int erase)
{
    static double xy[2 * MAXV];
    double start = 0, pt[4], real, stat;
    char axis[256], str[256];
    long long ax = strtoll(axid, NULL, 16);
    int n, count = 0;

    if (host.next == NULL || !host.name(ax, axis, sizeof axis)) return -1;
    if (erase) return 0;
    if ((n = host.path(ax, xy, MAXV, &start)) < 2) return 0;
    for (long long h = host.next(0); h != 0; h = host.next(h)) {
        if (host.xdata(h, "C3D_TURNOUT", &real, str, sizeof str) == 0) continue;
        if (host.xdata(h, "C3D_TO_MAIN_AXIS", &real, str, sizeof str) != 1000 || strcmp(str, axis) != 0) continue;
        if (host.path(h, pt, 2, &real) < 1) continue;
        stat = station_on(xy, n, start, pt[0], pt[1]);
        if (host.xdata(h, "C3D_TO_STAT", &real, str, sizeof str) == 1040 && fabs(real - stat) < 1e-9) continue;
        if (host.setReal(h, "C3D_TO_STAT", stat)) count++;
    }
    return count;
}
