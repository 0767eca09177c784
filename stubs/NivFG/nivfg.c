/*
 * Stand-in for NivFG.dll, the native Windows library of admissible levelling misclosures,
 * which cannot be had here. It holds a small table of Stellen, each with the orders it defines
 * and a limit formula +-(a + b * sqrt(s)) mm per order for runs (Ws), loops (Zu) and heights (Zh),
 * s in km. Only the entry points that Zalvetix calls are here; Zalvetix.exe.config maps the
 * decorated names of modNivFG.vb onto them. Every argument comes by address. lrtn is 0 when
 * computed, -1 for an unknown Stelle, -2 for an order the Stelle does not define. Texts go into
 * the caller's buffer without a terminating NUL.
 */
#include <math.h>
#include <stdio.h>
#include <string.h>

struct ordnung {
    int nr;
    double str_a, str_b;   /* Strecke: Hin- und Rueckmessung */
    double sch_a, sch_b;   /* Schleife */
    double dh_a, dh_b;     /* Hoehenunterschied */
};

struct stelle {
    int code;
    const char *kurz;
    const char *name;
    int anzahl;
    struct ordnung ord[4];
};

static const struct stelle stellen[] = {
    {1, "ML", "Musterland", 3, {
        {1, 0.5, 1.5, 0.0, 2.0, 1.0, 2.0},
        {2, 1.0, 2.0, 0.0, 4.0, 2.0, 3.0},
        {3, 2.0, 4.0, 0.0, 8.0, 4.0, 6.0}}},
    {2, "BS", "Beispielstadt", 2, {
        {1, 1.0, 2.0, 0.0, 3.0, 1.5, 2.5},
        {2, 2.0, 3.0, 0.0, 6.0, 3.0, 4.0}}},
};

#define ANZAHL (int)(sizeof stellen / sizeof stellen[0])

static const struct stelle *suche(int code)
{
    for (int i = 0; i < ANZAHL; i++)
        if (stellen[i].code == code)
            return &stellen[i];
    return NULL;
}

static const struct ordnung *ordnung(int code, int nr, int *lrtn)
{
    const struct stelle *st = suche(code);
    *lrtn = -1;
    if (!st)
        return NULL;
    *lrtn = -2;
    for (int i = 0; i < st->anzahl; i++)
        if (st->ord[i].nr == nr) {
            *lrtn = 0;
            return &st->ord[i];
        }
    return NULL;
}

static void grenzen(double a, double b, const double *s, double *unten, double *oben)
{
    *oben = a + b * sqrt(*s > 0 ? *s : 0);
    *unten = -*oben;
}

void nland(int *nland) { *nland = ANZAHL; }

void kland(int *laender)
{
    for (int i = 0; i < ANZAHL; i++)
        laender[i] = stellen[i].code;
}

void iland(const int *land, char *info, int *lrtn)
{
    char text[256];
    const struct stelle *st = suche(*land);
    *lrtn = -1;
    if (!st)
        return;
    snprintf(text, sizeof text, "%d,%s,%s", st->code, st->kurz, st->name);
    memcpy(info, text, strlen(text));
    *lrtn = 0;
}

void kwstr(const long long *land, char *info, int *lrtn)
{
    char text[256];
    int n;
    const struct stelle *st = suche((int)*land);
    *lrtn = -1;
    if (!st)
        return;
    n = snprintf(text, sizeof text, "%d", st->code);
    for (int i = 0; i < st->anzahl; i++)
        n += snprintf(text + n, sizeof text - n, ",%d", st->ord[i].nr);
    memcpy(info, text, n);
    *lrtn = 0;
}

void wstr(const int *land, const int *nr, const double *s, double *zsu, double *zso, int *lrtn)
{
    const struct ordnung *o = ordnung(*land, *nr, lrtn);
    if (o)
        grenzen(o->str_a, o->str_b, s, zsu, zso);
}

void wsch(const int *land, const int *nr, const double *u, double *fgu, double *fgo, int *lrtn)
{
    const struct ordnung *o = ordnung(*land, *nr, lrtn);
    if (o)
        grenzen(o->sch_a, o->sch_b, u, fgu, fgo);
}

void wdh(const int *land, const int *nr, const double *s, double *fgu, double *fgo, int *lrtn)
{
    const struct ordnung *o = ordnung(*land, *nr, lrtn);
    if (o)
        grenzen(o->dh_a, o->dh_b, s, fgu, fgo);
}
