/*
 * Stand-in for the US Forest Service national volume library (vollib.dll, a Windows DLL that
 * cannot be had here). It exports the two entry points the CFI module declares, VOLLIBVB and
 * BIOLIB, with the calling convention of those declarations: every argument by reference, each
 * string followed by its length passed by value, arrays passed as their first element. It
 * computes what the module reads back (the volume array, the biomass arrays and the error flag)
 * from the tree's own inputs with plain textbook formulas:
 *
 * - Stem form: a quadratic paraboloid through the diameter inside bark at breast height (4.5 ft)
 *   and the tip, a cylinder below breast height. Cross-section area then falls linearly with
 *   height, so Smalian's formula (mean of the end areas times the length) is exact for any
 *   section. The inside-bark diameter is DBH less the double bark thickness, else DBH times the
 *   bark ratio (0.9 when none is given). A top diameter t is reached at
 *   4.5 + (H - 4.5) (1 - (t / dib)^2).
 * - Cubic feet: total (ground to tip), stump, primary product (stump to the primary top),
 *   secondary product (primary top to the secondary top) and tip; cords at 79 cubic feet of
 *   solid wood to the cord.
 * - Board feet: the primary product cut into logs of the maximum log length plus trim, and a last
 *   log of whole even feet when at least the minimum log length; each log scaled on its
 *   small-end inside-bark diameter in whole inches by the Scribner formula rule
 *   (0.79 d^2 - 2 d - 4) L / 16 and the International 1/4-inch rule (0.22 d^2 - 0.71 d for each
 *   4-ft section, the diameter growing 1/2 inch a section).
 * - Biomass: the allometric equations of Jenkins et al. (2003), total aboveground dry weight
 *   exp(b0 + b1 ln dbh) kg with dbh in cm by species group, and the component ratios
 *   exp(c0 + c1 / dbh) for foliage, roots, stem bark and stem wood; branches are the rest. Green
 *   weight is twice the dry weight (100 percent moisture content). Pounds.
 *
 * Net volumes equal gross volumes (no defect comes in). Error flags: 1 no volume equation,
 * 3 DBH under 1 inch, 4 total height under 4.5 feet.
 */
#include <math.h>
#include <string.h>

typedef struct {
    int evod, opt;
    float maxlen, minlen, minlent, merchl, mtopp, mtops, stump, trim, btr, dbtbh, minbfd;
    char cor;
} MERCHRULES;

#define AREA_FACTOR 0.005454154 /* square feet per square inch of diameter: pi / 576 */
#define BH 4.5

static double StemDib, StemHeight;

/* Cross-section area inside bark (sq ft) at height h. */
static double area(double h)
{
    double a = AREA_FACTOR * StemDib * StemDib;
    if (h <= BH) return a;
    if (h >= StemHeight) return 0.0;
    return a * (StemHeight - h) / (StemHeight - BH);
}

/* Cubic feet between heights h1 and h2. */
static double volume(double h1, double h2)
{
    double v = 0.0;
    if (h2 <= h1) return 0.0;
    if (h1 < BH) {
        double top = h2 < BH ? h2 : BH;
        v += area(h1) * (top - h1);
        h1 = top;
    }
    if (h2 > h1) v += (area(h1) + area(h2)) / 2.0 * (h2 - h1);
    return v;
}

static double dib_at(double h)
{
    return sqrt(area(h) / AREA_FACTOR);
}

/* Height at which the stem tapers to the top diameter; the stump when the stem never reaches it. */
static double height_to(double top, double stump)
{
    double h;
    if (top <= 0.0) return StemHeight;
    h = BH + (StemHeight - BH) * (1.0 - (top / StemDib) * (top / StemDib));
    return top < StemDib && h > stump ? h : stump;
}

static double scribner(double d, double len)
{
    double bf = (0.79 * d * d - 2.0 * d - 4.0) * len / 16.0;
    return bf > 0.0 ? bf : 0.0;
}

static double international(double d, double len)
{
    double bf = 0.0;
    int i;
    for (i = 0; i < (int)(len / 4.0); i++) {
        double di = d + 0.5 * i;
        double s = 0.22 * di * di - 0.71 * di;
        if (s > 0.0) bf += s;
    }
    return bf;
}

void VOLLIBVB(int *regn, char *forst, int forst_len, char *voleq, int voleq_len,
              float *mtopp, float *mtops, float *stump, float *dbhob, float *drcob,
              char *httype, int httype_len, float *httot, int *htlog, float *ht1prd, float *ht2prd,
              float *upsht1, float *upsht2, float *upsd1, float *upsd2, int *htref,
              float *avgz1, float *avgz2, int *fclass, float *dbtbh, float *btr,
              int *i3, int *i7, int *i15, int *i20, int *i21,
              float *vol, float *logvol, float *logdia, float *loglen, float *bolht,
              int *tlogs, float *nologp, float *nologs,
              int *cutflg, int *bfpflg, int *cupflg, int *cdpflg, int *spflg,
              char *conspec, int conspec_len, char *prod, int prod_len, int *httfll,
              char *live, int live_len, int *ba, int *si, char *ctype, int ctype_len,
              int *errflag, int *dist, MERCHRULES *rules)
{
    double d = *dbhob > 0.0f ? *dbhob : *drcob;
    double dbt = *dbtbh > 0.0f ? *dbtbh : rules->dbtbh;
    double ratio = *btr > 0.0f ? *btr : rules->btr;
    double stumpHeight = rules->stump > 0.0f ? rules->stump : (*stump > 0.0f ? *stump : 1.0);
    double primaryTop = *mtopp > 0.0f ? *mtopp : rules->mtopp;
    double secondaryTop = *mtops > 0.0f ? *mtops : rules->mtops;
    double logLength = rules->maxlen > 0.0f ? rules->maxlen : 16.0;
    double minimumLength = rules->minlen > 0.0f ? rules->minlen : 8.0;
    double primaryHeight, secondaryHeight, position;
    int i, blank = 1, logs = 0;

    for (i = 0; i < 15; i++) vol[i] = 0.0f;
    *tlogs = 0;
    *nologp = 0.0f;
    *nologs = 0.0f;
    for (i = 0; i < voleq_len; i++) if (voleq[i] != ' ') blank = 0;
    if (blank) { *errflag = 1; return; }
    if (d < 1.0) { *errflag = 3; return; }
    if (*httot < BH) { *errflag = 4; return; }
    *errflag = 0;

    if (ratio <= 0.0 || ratio > 1.0) ratio = 0.9;
    StemDib = dbt > 0.0 ? d - dbt : d * ratio;
    StemHeight = *httot;
    if (secondaryTop <= 0.0 || secondaryTop > primaryTop) secondaryTop = primaryTop;
    primaryHeight = height_to(primaryTop, stumpHeight);
    secondaryHeight = height_to(secondaryTop, stumpHeight);
    if (secondaryHeight < primaryHeight) secondaryHeight = primaryHeight;

    if (*cutflg) vol[0] = (float)volume(0.0, StemHeight);
    vol[13] = (float)volume(0.0, stumpHeight);
    vol[14] = (float)volume(secondaryHeight, StemHeight);
    if (*cupflg) vol[3] = vol[4] = (float)volume(stumpHeight, primaryHeight);
    if (*cdpflg) vol[5] = vol[3] / 79.0f;
    if (*spflg) {
        vol[6] = vol[7] = (float)volume(primaryHeight, secondaryHeight);
        if (*cdpflg) vol[8] = vol[6] / 79.0f;
    }

    if (*bfpflg && (rules->minbfd <= 0.0f || d >= rules->minbfd)) {
        position = stumpHeight;
        while (logs < *i20 + 1) {
            double length = logLength;
            double top;
            if (position + logLength + rules->trim > primaryHeight) {
                length = 2.0 * floor((primaryHeight - position - rules->trim) / 2.0);
                if (length < minimumLength) break;
            }
            top = floor(dib_at(position + length + rules->trim));
            vol[1] += (float)scribner(top, length);
            vol[9] += (float)international(top, length);
            loglen[logs] = (float)length;
            logs++;
            position += length + rules->trim;
        }
        vol[2] = vol[1];
        vol[10] = vol[9];
        *tlogs = logs;
        *nologp = (float)logs;
    }
}

/* Jenkins et al. (2003) species groups: FIA species codes, b0, b1. */
static const struct { int from, to; double b0, b1; } Groups[] = {
    {10, 19, -2.5384, 2.4814},   /* true fir */
    {260, 269, -2.5384, 2.4814}, /* hemlock */
    {202, 202, -2.2304, 2.4435}, /* Douglas-fir */
    {100, 139, -2.5356, 2.4349}, /* pine */
    {90, 99, -2.0773, 2.3323},   /* spruce */
    {1, 299, -2.0336, 2.2592},   /* cedar, larch and other softwoods */
    {350, 359, -2.2094, 2.3867}, /* alder */
    {740, 749, -2.2094, 2.3867}, /* cottonwood, aspen */
    {920, 929, -2.2094, 2.3867}, /* willow */
    {300, 999, -2.4800, 2.4835}  /* mixed hardwood */
};

void BIOLIB(int *regn, char *forst, int forst_len, int *spec, char *bioeq, int bioeq_len,
            float *dbhob, float *httot, float *vol, float *biogrn, float *biodry, int *errflg)
{
    double cm = *dbhob * 2.54, total, foliage, roots, bark, wood;
    int softwood = *spec < 300, i, n = sizeof Groups / sizeof Groups[0];

    for (i = 0; i < 8; i++) biogrn[i] = biodry[i] = 0.0f;
    if (*dbhob < 1.0f) { *errflg = 3; return; }
    *errflg = 0;
    for (i = 0; i < n - 1; i++) if (*spec >= Groups[i].from && *spec <= Groups[i].to) break;
    total = exp(Groups[i].b0 + Groups[i].b1 * log(cm)) * 2.20462;
    foliage = total * exp(softwood ? -2.9584 + 4.4766 / cm : -4.0813 + 5.8816 / cm);
    roots = total * exp(softwood ? -1.5619 + 0.6614 / cm : -1.6911 + 0.8160 / cm);
    bark = total * exp(softwood ? -2.0980 - 1.1432 / cm : -2.0129 - 1.6805 / cm);
    wood = total * exp(softwood ? -0.3737 - 1.8055 / cm : -0.3065 - 5.4240 / cm);
    biodry[0] = (float)total;
    biodry[1] = (float)wood;
    biodry[2] = (float)bark;
    biodry[3] = (float)foliage;
    biodry[4] = (float)roots;
    biodry[5] = (float)(total - wood - bark - foliage);
    biodry[6] = (float)(total - wood - bark);
    biodry[7] = (float)(wood + bark);
    for (i = 0; i < 8; i++) biogrn[i] = 2.0f * biodry[i];
}
