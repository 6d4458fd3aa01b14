/* Stand-in for the ITU's world-map library idwm32d.dll (Windows only, not to be had): only the
 * routines the project's C# code calls, with the signatures of brivodex.br.sts's IIdwmLibrary.cs, on a
 * spherical earth. Angles in radians except azimuths (degrees clockwise from north); distances in
 * km. Built by gcc from brivodex.br.sts's project; Mono finds it through brivodex.br.sts.dll.config. */
#include <math.h>

#define R_EARTH 6371.0
#define DEG (180.0 / M_PI)

static void vec(double lon, double lat, double v[3])
{
    v[0] = cos(lat) * cos(lon); v[1] = cos(lat) * sin(lon); v[2] = sin(lat);
}

static void cross(const double a[3], const double b[3], double c[3])
{
    c[0] = a[1] * b[2] - a[2] * b[1]; c[1] = a[2] * b[0] - a[0] * b[2]; c[2] = a[0] * b[1] - a[1] * b[0];
}

static double dot(const double a[3], const double b[3]) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }

/* distance and initial azimuth from point 1 to point 2 */
void D_GEOPPDA(double *rlon1, double *rlat1, double *rlon2, double *rlat2, double *rdist, double *razim)
{
    double dlon = *rlon2 - *rlon1;
    double s = sin((*rlat2 - *rlat1) / 2), t = sin(dlon / 2);
    double a = s * s + cos(*rlat1) * cos(*rlat2) * t * t;
    double az = atan2(sin(dlon) * cos(*rlat2), cos(*rlat1) * sin(*rlat2) - sin(*rlat1) * cos(*rlat2) * cos(dlon)) * DEG;
    *rdist = 2 * R_EARTH * atan2(sqrt(a), sqrt(1 - a));
    az = fmod(az + 360.0, 360.0);
    *razim = az >= 360.0 ? 0.0 : az;
}

/* point reached from point 1 after rdist km on initial azimuth razim */
void D_GEOPDAP(double *rlon1, double *rlat1, double *rdist, double *razim, double *rlon2, double *rlat2)
{
    double d = *rdist / R_EARTH, az = *razim / DEG;
    double lat = asin(sin(*rlat1) * cos(d) + cos(*rlat1) * sin(d) * cos(az));
    double lon = *rlon1 + atan2(sin(az) * sin(d) * cos(*rlat1), cos(d) - sin(*rlat1) * sin(lat));
    *rlat2 = lat;
    *rlon2 = remainder(lon, 2 * M_PI);
}

/* is p on the minor arc a-b whose pole is n */
static int on_arc(const double a[3], const double b[3], const double n[3], const double p[3])
{
    double t[3];
    cross(a, p, t);
    if (dot(t, n) < -1e-12) return 0;
    cross(p, b, t);
    return dot(t, n) >= -1e-12;
}

/* crossings of the great-circle path (start, distance, azimuth) with the line crdln
 * (numpnt lon/lat pairs); crosvek gets lon/lat pairs, iposv the 1-based segment of each */
void D_GEOCGLCO(double *rlon, double *rlat, double *rdist, double *razim, double *crdln, int *numpnt,
                int *maxcros, double *crosvek, int *cross_n, int *irest, int *iposv)
{
    double lon2, lat2, a[3], b[3], n1[3];
    int i, k;
    D_GEOPDAP(rlon, rlat, rdist, razim, &lon2, &lat2);
    vec(*rlon, *rlat, a); vec(lon2, lat2, b); cross(a, b, n1);
    *cross_n = 0; *irest = 0;
    for (i = 0; i + 1 < *numpnt; i++) {
        double c[3], d[3], n2[3], x[3], len;
        vec(crdln[2 * i], crdln[2 * i + 1], c); vec(crdln[2 * i + 2], crdln[2 * i + 3], d);
        cross(c, d, n2); cross(n1, n2, x);
        len = sqrt(dot(x, x));
        if (len < 1e-15) continue;
        for (k = 0; k < 2; k++) {
            double p[3] = { x[0] / len, x[1] / len, x[2] / len };
            if (k) { p[0] = -p[0]; p[1] = -p[1]; p[2] = -p[2]; }
            if (!on_arc(a, b, n1, p) || !on_arc(c, d, n2, p)) continue;
            if (*cross_n >= *maxcros) { *irest = 1; return; }
            crosvek[2 * *cross_n] = atan2(p[1], p[0]);
            crosvek[2 * *cross_n + 1] = asin(p[2]);
            iposv[*cross_n] = i + 1;
            (*cross_n)++;
        }
    }
}
