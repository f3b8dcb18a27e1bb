/*
 * textodbc.c - a small unixODBC driver that stands in for the
 * "Microsoft Text Driver (*.txt; *.csv)" (the Jet ODBC text driver).
 * That driver exists only on Windows; AuditViewer uses it through
 * System.Data.Odbc to query flex audit CSV files, so on Linux/Mono this
 * driver is registered under the same name (see Makefile / odbcinst.ini).
 *
 * Supported SQL (what AuditViewer sends):
 *   SELECT [TOP n] * | col[,col...] FROM [file.csv]
 *     [WHERE col op value [AND col op value ...]] [ORDER BY col [ASC|DESC][, ...]]
 *   op: = <> != < > <= >=   value: 'string' ('' escape), number, or a column.
 * Table = file in the Dbq folder; first line = column names. Delimiter from
 * schema.ini (Format=Delimited(x)/CSVDelimited/TabDelimited), else from the
 * Jet registry value HKLM\SOFTWARE\Microsoft\Jet\4.0\Engines\Text\Format as
 * stored by Mono (values.xml under $MONO_REGISTRY_PATH or /etc/mono/registry),
 * else comma. All result columns are SQL_VARCHAR.
 */
#define _GNU_SOURCE
#include <sql.h>
#include <sqlext.h>
#include <odbcinst.h>
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

#define PFX "[TextDriver] "
#define MAXC 256 /* max items in select list / where / order by */

typedef struct { char state[6]; char msg[4608]; int has; } Diag;
typedef struct { Diag d; } Env;
typedef struct { Diag d; char dir[4096]; } Dbc;
typedef struct {
    Diag d; Dbc *dbc; char *sql;
    char *buf, *gen; char **names; int tcols;   /* loaded table */
    char ***rows; int trows;              /* all data rows of the table */
    int *idx; int nrow;                   /* result rows (indexes into rows) */
    int map[MAXC]; int ncol; int *width;  /* result columns */
    int cur, gd_col; size_t gd_off; int active;
} Stmt;

/* ---------- diagnostics ---------- */
static SQLRETURN err(Diag *d, const char *st, const char *fmt, const char *a)
{
    snprintf(d->state, sizeof d->state, "%s", st);
    snprintf(d->msg, sizeof d->msg, fmt, a ? a : "");
    d->has = 1;
    return SQL_ERROR;
}
static void info(Diag *d, const char *st, const char *m) { err(d, st, "%s", m); }

/* copy string into an output buffer; returns 1 when truncated */
static int cpy(void *dst, SQLLEN cap, const char *s)
{
    size_t n = strlen(s);
    if (dst && cap > 0) {
        size_t k = n < (size_t)cap - 1 ? n : (size_t)cap - 1;
        memcpy(dst, s, k); ((char *)dst)[k] = 0;
    }
    return dst && (SQLLEN)n >= cap;
}
static SQLRETURN outs(Diag *d, const char *s, void *dst, SQLLEN cap, SQLSMALLINT *len)
{
    if (len) *len = (SQLSMALLINT)strlen(s);
    if (cpy(dst, cap, s)) { info(d, "01004", PFX "String data, right truncated."); return SQL_SUCCESS_WITH_INFO; }
    return SQL_SUCCESS;
}

/* ---------- value comparison: dates, numbers, strings ---------- */
static int num(const char **p, int maxd, int *out, int *nd)
{
    int n = 0, c = 0;
    while (isdigit((unsigned char)**p) && c < maxd) { n = n * 10 + *(*p)++ - '0'; c++; }
    *out = n; if (nd) *nd = c;
    return c > 0;
}
static int parse_date(const char *s, long long *key)
{
    const char *p = s; int a, b, c, na, nc, y, mo, d, h = 0, mi = 0, se = 0, ms = 0; char sep;
    while (*p == ' ') p++;
    if (!num(&p, 4, &a, &na)) return 0;
    sep = *p; if (sep != '/' && sep != '-' && sep != '.') return 0; p++;
    if (!num(&p, 2, &b, NULL) || *p++ != sep || !num(&p, 4, &c, &nc)) return 0;
    if (na == 4) { y = a; mo = b; d = c; if (nc > 2) return 0; }
    else if (nc == 4) { y = c; if (sep == '/') { mo = a; d = b; } else { d = a; mo = b; } }
    else return 0;
    if (*p == ' ' || *p == 'T') {
        while (*p == ' ' || *p == 'T') p++;
        if (isdigit((unsigned char)*p)) {
            if (!num(&p, 2, &h, NULL) || *p++ != ':' || !num(&p, 2, &mi, NULL)) return 0;
            if (*p == ':') { p++; if (!num(&p, 2, &se, NULL)) return 0; }
            if (*p == '.' || *p == ',') {
                int k = 0; p++;
                while (isdigit((unsigned char)*p)) { if (k < 3) ms = ms * 10 + *p - '0'; k++; p++; }
                if (!k) return 0;
                while (k < 3) { ms *= 10; k++; }
            }
            while (*p == ' ') p++;
            if ((toupper((unsigned char)p[0]) == 'A' || toupper((unsigned char)p[0]) == 'P') && toupper((unsigned char)p[1]) == 'M') {
                if (h < 1 || h > 12) return 0;
                h = h % 12 + (toupper((unsigned char)p[0]) == 'P' ? 12 : 0);
                p += 2;
            }
        }
    }
    while (*p == ' ') p++;
    if (*p || mo < 1 || mo > 12 || d < 1 || d > 31 || h > 23 || mi > 59 || se > 59) return 0;
    *key = ((((((long long)y * 13 + mo) * 32 + d) * 24 + h) * 60 + mi) * 60 + se) * 1000 + ms;
    return 1;
}
static int parse_num(const char *s, double *v)
{
    const char *p; char *e; int dig = 0;
    for (p = s; *p; p++) {
        if (isdigit((unsigned char)*p)) dig = 1;
        else if (!strchr("+-.eE ", *p)) return 0;
    }
    if (!dig) return 0;
    *v = strtod(s, &e);
    while (*e == ' ') e++;
    return *e == 0 && e != s;
}
static int cmpv(const char *a, const char *b)
{
    long long x, y; double u, v;
    if (!*a || !*b) return (*a != 0) - (*b != 0);
    if (parse_date(a, &x) && parse_date(b, &y)) return (x > y) - (x < y);
    if (parse_num(a, &u) && parse_num(b, &v)) return (u > v) - (u < v);
    return strcasecmp(a, b);
}

/* ---------- file loading ---------- */
static const unsigned short cp1252[32] = {
    0x20AC,0x81,0x201A,0x192,0x201E,0x2026,0x2020,0x2021,0x2C6,0x2030,0x160,0x2039,0x152,0x8D,0x17D,0x8F,
    0x90,0x2018,0x2019,0x201C,0x201D,0x2022,0x2013,0x2014,0x2DC,0x2122,0x161,0x203A,0x153,0x9D,0x17E,0x178 };

static int utf8_ok(const unsigned char *s, size_t n)
{
    size_t i = 0;
    while (i < n) {
        int k = s[i] < 0x80 ? 0 : (s[i] >> 5) == 6 ? 1 : (s[i] >> 4) == 14 ? 2 : (s[i] >> 3) == 30 ? 3 : -1;
        if (k < 0 || i + k >= n + (k ? 0 : 1)) return 0;
        for (i++; k > 0; k--, i++) if ((s[i] & 0xC0) != 0x80) return 0;
    }
    return 1;
}
static size_t put8(char *o, unsigned c)
{
    if (c < 0x80) { o[0] = (char)c; return 1; }
    if (c < 0x800) { o[0] = (char)(0xC0 | c >> 6); o[1] = (char)(0x80 | (c & 63)); return 2; }
    o[0] = (char)(0xE0 | c >> 12); o[1] = (char)(0x80 | ((c >> 6) & 63)); o[2] = (char)(0x80 | (c & 63)); return 3;
}

/* UTF-8 -> UTF-16 (unixODBC SQLWCHAR); returns number of 16-bit units */
static size_t to16(const char *s, unsigned short *w)
{
    const unsigned char *p = (const unsigned char *)s; size_t n = 0;
    while (*p) {
        unsigned cp = *p++; int more = cp >= 0xF0 ? 3 : cp >= 0xE0 ? 2 : cp >= 0xC0 ? 1 : 0;
        if (more) cp &= 0x3F >> more;
        while (more-- && (*p & 0xC0) == 0x80) cp = cp << 6 | (*p++ & 0x3F);
        if (cp >= 0x10000) { cp -= 0x10000; w[n++] = (unsigned short)(0xD800 | cp >> 10); cp = 0xDC00 | (cp & 0x3FF); }
        w[n++] = (unsigned short)cp;
    }
    return n;
}

/* find a file in dir, case-insensitively if needed; result in out */
static int find_file(const char *dir, const char *name, char *out, size_t cap)
{
    struct stat st; DIR *dp; struct dirent *e; int ok = 0;
    snprintf(out, cap, "%s/%s", dir, name);
    if (stat(out, &st) == 0 && S_ISREG(st.st_mode)) return 1;
    if (!(dp = opendir(dir))) return 0;
    while ((e = readdir(dp))) if (!strcasecmp(e->d_name, name)) { snprintf(out, cap, "%s/%s", dir, e->d_name); ok = 1; break; }
    closedir(dp);
    return ok;
}
static char *slurp(const char *path, size_t *n)
{
    FILE *f = fopen(path, "rb"); char *b; long sz;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END); sz = ftell(f); fseek(f, 0, SEEK_SET);
    if (sz < 0 || !(b = malloc((size_t)sz + 1))) { fclose(f); return NULL; }
    *n = fread(b, 1, (size_t)sz, f); b[*n] = 0; fclose(f);
    return b;
}
static char *trim(char *s)
{
    char *e;
    while (*s == ' ' || *s == '\t') s++;
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t')) *--e = 0;
    return s;
}
/* Format=... value -> delimiter char, 0 if not recognised */
static int fmt_delim(const char *v)
{
    while (*v == ' ') v++;
    if (!strncasecmp(v, "CSVDelimited", 12)) return ',';
    if (!strncasecmp(v, "TabDelimited", 12)) return '\t';
    if (!strncasecmp(v, "Delimited(", 10) && v[10] && v[11] == ')') return (unsigned char)v[10];
    return 0;
}
/* schema.ini section for the file: sets *delim, *header when present */
static void schema_ini(const char *dir, const char *file, int *delim, int *header)
{
    char path[4200], *b, *line, *save = NULL; size_t n; int in = 0;
    if (!find_file(dir, "schema.ini", path, sizeof path) || !(b = slurp(path, &n))) return;
    for (line = strtok_r(b, "\r\n", &save); line; line = strtok_r(NULL, "\r\n", &save)) {
        char *l = trim(line), *eq;
        if (*l == '[') { char *e = strchr(l, ']'); if (e) *e = 0; in = !strcasecmp(trim(l + 1), file); continue; }
        if (!in || !(eq = strchr(l, '='))) continue;
        *eq = 0;
        if (!strcasecmp(trim(l), "Format")) { int c = fmt_delim(trim(eq + 1)); if (c) *delim = c; }
        else if (!strcasecmp(trim(l), "ColNameHeader")) *header = strncasecmp(trim(eq + 1), "false", 5) != 0;
    }
    free(b);
}
/* Jet "Format" value from Mono's registry store (values.xml) */
static int registry_delim(void)
{
    const char *key = "/LocalMachine/software/microsoft/jet/4.0/engines/text/values.xml";
    char path[4200], *b, *p, *q; size_t n; int c = 0;
    const char *root = getenv("MONO_REGISTRY_PATH"), *cfg = getenv("MONO_CFG_DIR");
    if (root && *root) snprintf(path, sizeof path, "%s%s", root, key);
    else if (cfg && *cfg) snprintf(path, sizeof path, "%s/mono/registry%s", cfg, key);
    else snprintf(path, sizeof path, "/etc/mono/registry%s", key);
    if (!(b = slurp(path, &n))) return 0;
    for (p = b; (p = strstr(p, "<value")); p++) {
        q = p + 6;
        while (*q && *q != '>' && strncasecmp(q, "name=", 5)) q++;
        if (strncasecmp(q, "name=\"Format\"", 13)) continue;
        if ((q = strchr(q, '>'))) c = fmt_delim(q + 1);
        break;
    }
    free(b);
    return c;
}

static void free_result(Stmt *s)
{
    int i;
    for (i = 0; i < s->trows; i++) free(s->rows[i]);
    free(s->rows); free(s->names); free(s->buf); free(s->gen); free(s->idx); free(s->width);
    s->rows = NULL; s->names = NULL; s->buf = s->gen = NULL; s->idx = NULL; s->width = NULL;
    s->trows = s->tcols = s->nrow = s->ncol = 0; s->cur = -1; s->active = 0;
}

/* load file into s->names / s->rows */
static SQLRETURN load(Stmt *s, const char *file)
{
    char path[4200], *b, *p, *end, **f = NULL; size_t n, nf, cf = 0; int delim = 0, header = 1, first = 1;
    const char *dir = s->dbc->dir;
    if (!find_file(dir, file, path, sizeof path)) {
        char alt[1024], *h; snprintf(alt, sizeof alt, "%s", file);   /* Jet also accepts file#csv */
        if ((h = strrchr(alt, '#'))) *h = '.';
        if (!h || !find_file(dir, alt, path, sizeof path)) {
            snprintf(path, sizeof path, "%s/%s", dir, file);
            return err(&s->d, "42S02", PFX "Could not find file '%s'.", path);
        }
    }
    if (!(b = slurp(path, &n))) return err(&s->d, "HY000", PFX "Cannot read file '%s'.", path);
    schema_ini(dir, strrchr(path, '/') + 1, &delim, &header);
    if (!delim) delim = registry_delim();
    if (!delim) delim = ',';
    if (n >= 3 && !memcmp(b, "\xEF\xBB\xBF", 3)) { memmove(b, b + 3, n - 2); n -= 3; }
    if (!utf8_ok((unsigned char *)b, n)) {                      /* ANSI (cp1252) -> UTF-8 */
        char *o = malloc(n * 3 + 1); size_t i, k = 0;
        for (i = 0; i < n; i++) {
            unsigned c = (unsigned char)b[i];
            k += put8(o + k, c >= 0x80 && c < 0xA0 ? cp1252[c - 0x80] : c);
        }
        o[k] = 0; free(b); b = o; n = k;
    }
    s->buf = b; p = b; end = b + n;
    while (p < end) {
        nf = 0;
        for (;;) {                                          /* one field */
            char *out = p, *start = p, c;
            if (*p == '"') {
                for (p++; p < end; ) {
                    if (*p == '"') { if (p + 1 < end && p[1] == '"') { *out++ = '"'; p += 2; continue; } p++; break; }
                    *out++ = *p++;
                }
            }
            while (p < end && *p != delim && *p != '\n' && *p != '\r') *out++ = *p++;
            c = p < end ? *p : '\n';
            if (c == delim) p++;
            else { if (p < end && *p == '\r') p++; if (p < end && *p == '\n') p++; }
            *out = 0;
            if (nf == cf) { cf = cf ? cf * 2 : 16; f = realloc(f, cf * sizeof *f); }
            f[nf++] = start;
            if (c != delim) break;
        }
        if (nf == 1 && !*f[0]) continue;                    /* blank line */
        if (first) {
            int i; first = 0;
            s->tcols = (int)nf; s->names = calloc(nf, sizeof(char *)); s->gen = malloc(nf * 16);
            for (i = 0; i < (int)nf; i++) {
                s->names[i] = header ? trim(f[i]) : "";
                if (!*s->names[i]) { snprintf(s->gen + i * 16, 16, "F%d", i + 1); s->names[i] = s->gen + i * 16; }
            }
            if (header) continue;
        }
        {
            char **r = malloc((size_t)s->tcols * sizeof *r); int i;
            for (i = 0; i < s->tcols; i++) r[i] = i < (int)nf ? f[i] : "";
            if (!(s->trows & (s->trows - 1))) s->rows = realloc(s->rows, (size_t)(s->trows ? s->trows * 2 : 1) * sizeof *s->rows);
            s->rows[s->trows++] = r;
        }
    }
    free(f);
    if (first) return err(&s->d, "HY000", PFX "File '%s' is empty.", path);
    return SQL_SUCCESS;
}

/* ---------- SQL parsing / execution ---------- */
typedef struct { char t; char *s; } Tok;   /* t: i=ident b=[ident] s=string n=number o=operator ,*;( */

/* returns the token count, or -1 - count on error (tokens so far must still be freed) */
static int tokenize(char *q, Tok *tk, int max)
{
    int n = 0; char *p = q;
    while (*p) {
        char *o;
        if (n >= max - 1) return -1 - n;
        if (isspace((unsigned char)*p)) { p++; continue; }
        if (*p == '[' || *p == '`') {
            char close = *p == '[' ? ']' : '`', *e = strchr(p + 1, close);
            if (!e) return -1 - n;
            *e = 0; tk[n].t = 'b'; tk[n++].s = p + 1; p = e + 1; continue;
        }
        if (*p == '\'' || *p == '#') {                       /* 'string' or #date# */
            char qc = *p; o = ++p; tk[n].t = 's'; tk[n].s = o;
            for (;;) {
                if (!*p) return -1 - n;
                if (*p == qc) { if (qc == '\'' && p[1] == '\'') { *o++ = '\''; p += 2; continue; } p++; break; }
                *o++ = *p++;
            }
            *o = 0; n++; continue;
        }
        if (strchr("<>=!", *p)) {
            static char ops[][3] = { "<=", ">=", "<>", "!=", "<", ">", "=" }; int i;
            for (i = 0; i < 7; i++) if (!strncmp(p, ops[i], strlen(ops[i]))) break;
            if (i == 7) return -1 - n;
            tk[n].t = 'o'; tk[n++].s = ops[i]; p += strlen(ops[i]); continue;
        }
        if ((o = strchr(",*;()", *p))) { static char pc[5][2] = { ",", "*", ";", "(", ")" }; tk[n].t = *p++; tk[n++].s = pc[o - ",*;()"]; continue; }
        o = p;
        if (*p == '-' || *p == '+') p++;
        while (*p && (isalnum((unsigned char)*p) || strchr("_$.#-+", *p) || (unsigned char)*p >= 0x80)) {
            if ((*p == '-' || *p == '+') && !(p > o && (p[-1] == 'e' || p[-1] == 'E'))) break;
            p++;
        }
        if (p == o) return -1 - n;
        {
            double v; char save = *p; int isnum;
            *p = 0; isnum = parse_num(o, &v); *p = save;
            tk[n].t = isnum ? 'n' : 'i'; tk[n++].s = strndup(o, (size_t)(p - o)); /* copy: *p may still be needed */
        }
    }
    tk[n].t = 0; tk[n].s = "";
    return n;
}

static int kw(Tok *t, const char *w) { return t->t == 'i' && !strcasecmp(t->s, w); }
static int col_index(Stmt *s, const char *name)
{
    int i;
    for (i = 0; i < s->tcols; i++) if (!strcasecmp(s->names[i], name)) return i;
    return -1;
}

typedef struct { char ***rows; int n, key[MAXC], desc[MAXC]; } Sort;
static int row_cmp(const void *x, const void *y, void *ctx)
{
    const Sort *o = ctx; int a = *(const int *)x, b = *(const int *)y, i, c;
    for (i = 0; i < o->n; i++) {
        c = cmpv(o->rows[a][o->key[i]], o->rows[b][o->key[i]]);
        if (c) return o->desc[i] ? -c : c;
    }
    return (a > b) - (a < b);
}

static SQLRETURN execute(Stmt *s)
{
    Tok tk[4 * MAXC]; char *q = strdup(s->sql); int nt, i = 0, top = -1, star = 0, nsel = 0, ncond = 0, nord = 0;
    Tok *sel[MAXC], *cl[MAXC], *cr[MAXC], *cop[MAXC], *ord[MAXC]; int desc[MAXC];
    int lc[MAXC], rc[MAXC]; char *table = NULL; SQLRETURN ret = SQL_ERROR; int r, k; Sort so;

    free_result(s);
    nt = tokenize(q, tk, 4 * MAXC);
#define SYNTAX(T) do { ret = err(&s->d, "42000", PFX "Syntax error in SQL statement near '%s'.", (T)->t ? (T)->s : "<end>"); goto done; } while (0)
    if (nt < 0) { nt = -1 - nt; ret = err(&s->d, "42000", PFX "Syntax error in SQL statement (bad character, unterminated quote or bracket, or too long): %s", s->sql); goto done; }
    while (nt > 0 && tk[nt - 1].t == ';') nt--;
    tk[nt].t = 0;
    if (!kw(&tk[i++], "SELECT")) { ret = err(&s->d, "42000", PFX "Only SELECT statements are supported: '%s'.", s->sql); goto done; }
    if (kw(&tk[i], "TOP")) {
        i++; if (tk[i].t != 'n') SYNTAX(&tk[i]);
        top = atoi(tk[i++].s);
    }
    if (tk[i].t == '*') { star = 1; i++; }
    else for (;;) {
        if ((tk[i].t != 'i' && tk[i].t != 'b') || kw(&tk[i], "FROM") || nsel >= MAXC) SYNTAX(&tk[i]);
        sel[nsel++] = &tk[i++];
        if (tk[i].t != ',') break;
        i++;
    }
    if (!kw(&tk[i++], "FROM") || (tk[i].t != 'b' && tk[i].t != 'i')) SYNTAX(&tk[i - 1]);
    table = tk[i++].s;
    if (kw(&tk[i], "WHERE")) {
        i++;
        for (;;) {
            if ((tk[i].t != 'i' && tk[i].t != 'b') || tk[i + 1].t != 'o' || !strchr("ibsn", tk[i + 2].t) || !tk[i + 2].t || ncond >= MAXC)
                SYNTAX(&tk[i]);
            cl[ncond] = &tk[i]; cop[ncond] = &tk[i + 1]; cr[ncond++] = &tk[i + 2]; i += 3;
            if (!kw(&tk[i], "AND")) break;
            i++;
        }
    }
    if (kw(&tk[i], "ORDER")) {
        i++; if (!kw(&tk[i++], "BY")) SYNTAX(&tk[i - 1]);
        for (;;) {
            if ((tk[i].t != 'i' && tk[i].t != 'b') || nord >= MAXC) SYNTAX(&tk[i]);
            desc[nord] = 0; ord[nord++] = &tk[i++];
            if (kw(&tk[i], "DESC")) { desc[nord - 1] = 1; i++; } else if (kw(&tk[i], "ASC")) i++;
            if (tk[i].t != ',') break;
            i++;
        }
    }
    if (tk[i].t) SYNTAX(&tk[i]);
    if ((ret = load(s, table)) != SQL_SUCCESS) goto done;
    ret = SQL_ERROR;
#define COL(t, dst) do { if (((dst) = col_index(s, (t)->s)) < 0) { err(&s->d, "42S22", PFX "Unknown column '%s'.", (t)->s); goto fail; } } while (0)
    if (star) { s->ncol = s->tcols < MAXC ? s->tcols : MAXC; for (k = 0; k < s->ncol; k++) s->map[k] = k; }
    else { s->ncol = nsel; for (k = 0; k < nsel; k++) COL(sel[k], s->map[k]); }
    for (k = 0; k < ncond; k++) { COL(cl[k], lc[k]); rc[k] = -1; if (cr[k]->t == 'i' || cr[k]->t == 'b') COL(cr[k], rc[k]); }
    for (k = 0; k < nord; k++) { COL(ord[k], so.key[k]); so.desc[k] = desc[k]; }
    s->idx = malloc((size_t)(s->trows + 1) * sizeof(int));
    for (r = 0; r < s->trows; r++) {
        int pass = 1;
        for (k = 0; k < ncond && pass; k++) {
            const char *a = s->rows[r][lc[k]], *b = rc[k] >= 0 ? s->rows[r][rc[k]] : cr[k]->s, *op = cop[k]->s;
            int c = cmpv(a, b);
            if ((!*a && *b) || (*a && !*b && rc[k] >= 0)) pass = 0;      /* empty field acts as NULL */
            else if (!strcmp(op, "=")) pass = c == 0;
            else if (!strcmp(op, "<>") || !strcmp(op, "!=")) pass = c != 0;
            else if (!strcmp(op, "<")) pass = c < 0;
            else if (!strcmp(op, ">")) pass = c > 0;
            else if (!strcmp(op, "<=")) pass = c <= 0;
            else pass = c >= 0;
        }
        if (pass) s->idx[s->nrow++] = r;
    }
    if (nord) { so.rows = s->rows; so.n = nord; qsort_r(s->idx, (size_t)s->nrow, sizeof(int), row_cmp, &so); }
    if (top >= 0 && s->nrow > top) s->nrow = top;
    s->width = calloc((size_t)s->ncol + 1, sizeof(int));
    for (k = 0; k < s->ncol; k++) {
        s->width[k] = 255;
        for (r = 0; r < s->nrow; r++) { int l = (int)strlen(s->rows[s->idx[r]][s->map[k]]); if (l > s->width[k]) s->width[k] = l; }
    }
    s->active = 1; s->cur = -1; ret = SQL_SUCCESS;
    goto done;
fail:
    free_result(s);
done:
    for (k = 0; k < nt; k++) if (tk[k].t == 'i' || tk[k].t == 'n') free(tk[k].s);
    free(q);
    return ret;
}

/* ---------- handles ---------- */
#define CLR(h) (((Diag *)(h))->has = 0)

SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out)
{
    if (!out) return SQL_ERROR;
    if (type == SQL_HANDLE_ENV) *out = calloc(1, sizeof(Env));
    else if (type == SQL_HANDLE_DBC) *out = calloc(1, sizeof(Dbc));
    else if (type == SQL_HANDLE_STMT) { Stmt *s = calloc(1, sizeof(Stmt)); s->dbc = in; s->cur = -1; *out = s; }
    else { if (in) err(in, "HY092", PFX "Descriptor handles are not supported.", NULL); return SQL_ERROR; }
    return *out ? SQL_SUCCESS : SQL_ERROR;
}
SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h)
{
    if (type == SQL_HANDLE_STMT && h) { free_result(h); free(((Stmt *)h)->sql); }
    free(h);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV e, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)a; (void)v; (void)l; CLR(e); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetEnvAttr(SQLHENV e, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *ol)
{
    (void)l; CLR(e);
    if (v) *(SQLINTEGER *)v = a == SQL_ATTR_ODBC_VERSION ? SQL_OV_ODBC3 : 0;
    if (ol) *ol = sizeof(SQLINTEGER);
    return SQL_SUCCESS;
}

/* ---------- connection ---------- */
static SQLRETURN set_dir(Dbc *c, const char *dq)
{
    struct stat st; char *p; size_t n;
    snprintf(c->dir, sizeof c->dir, "%s", dq && *dq ? dq : ".");
    for (p = c->dir; *p; p++) if (*p == '\\') *p = '/';
    n = strlen(c->dir);
    while (n > 1 && (c->dir[n - 1] == '/' || c->dir[n - 1] == ' ')) c->dir[--n] = 0;
    if (stat(c->dir, &st) || !S_ISDIR(st.st_mode)) return err(&c->d, "08001", PFX "'%s' is not a valid path (Dbq folder not found).", c->dir);
    return SQL_SUCCESS;
}
/* value of key in an ODBC connection string ({} quoting allowed) */
static int cs_get(const char *cs, const char *key, char *out, size_t cap)
{
    const char *p = cs;
    while (*p) {
        const char *k, *ke, *v, *ve;
        while (*p == ';' || *p == ' ') p++;
        k = p; while (*p && *p != '=' && *p != ';') p++;
        ke = p; while (ke > k && ke[-1] == ' ') ke--;
        if (*p != '=') continue;
        p++; while (*p == ' ') p++;
        if (*p == '{') { v = ++p; while (*p && *p != '}') p++; ve = p; if (*p) p++; while (*p && *p != ';') p++; }
        else { v = p; while (*p && *p != ';') p++; ve = p; while (ve > v && ve[-1] == ' ') ve--; }
        if ((size_t)(ke - k) == strlen(key) && !strncasecmp(k, key, strlen(key))) {
            snprintf(out, cap, "%.*s", (int)(ve - v), v); return 1;
        }
    }
    return 0;
}
static SQLRETURN connect_dsn(Dbc *c, const char *dsn)
{
    char dq[4096] = "";
    SQLGetPrivateProfileString(dsn, "Dbq", "", dq, sizeof dq, "odbc.ini");
    if (!*dq) SQLGetPrivateProfileString(dsn, "DefaultDir", "", dq, sizeof dq, "odbc.ini");
    return set_dir(c, dq);
}
SQLRETURN SQL_API SQLDriverConnect(SQLHDBC h, SQLHWND w, SQLCHAR *in, SQLSMALLINT inl, SQLCHAR *out, SQLSMALLINT cap,
                                   SQLSMALLINT *outl, SQLUSMALLINT compl)
{
    Dbc *c = h; char cs[8192], v[4096];
    (void)w; (void)compl; CLR(c);
    snprintf(cs, sizeof cs, "%.*s", inl == SQL_NTS ? (int)strlen((char *)in) : inl, in ? (char *)in : "");
    if (out) outs(&c->d, cs, out, cap, outl); else if (outl) *outl = (SQLSMALLINT)strlen(cs);
    if (cs_get(cs, "Dbq", v, sizeof v) || cs_get(cs, "DefaultDir", v, sizeof v)) return set_dir(c, v);
    if (cs_get(cs, "DSN", v, sizeof v)) return connect_dsn(c, v);
    return set_dir(c, NULL);
}
SQLRETURN SQL_API SQLConnect(SQLHDBC h, SQLCHAR *dsn, SQLSMALLINT dl, SQLCHAR *u, SQLSMALLINT ul, SQLCHAR *pw, SQLSMALLINT pl)
{
    char d[512];
    (void)u; (void)ul; (void)pw; (void)pl; CLR(h);
    snprintf(d, sizeof d, "%.*s", dl == SQL_NTS ? (int)strlen((char *)dsn) : dl, (char *)dsn);
    return connect_dsn(h, d);
}
SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) { CLR(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLEndTran(SQLSMALLINT t, SQLHANDLE h, SQLSMALLINT c) { (void)t; (void)h; (void)c; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)a; (void)v; (void)l; CLR(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *ol)
{
    Dbc *c = h; CLR(c);
    if (a == SQL_ATTR_CURRENT_CATALOG) { SQLSMALLINT n; SQLRETURN r = outs(&c->d, c->dir, v, l, &n); if (ol) *ol = n; return r; }
    if (v) *(SQLUINTEGER *)v = a == SQL_ATTR_AUTOCOMMIT ? SQL_AUTOCOMMIT_ON : a == SQL_ATTR_ACCESS_MODE ? SQL_MODE_READ_ONLY
                             : a == SQL_ATTR_TXN_ISOLATION ? SQL_TXN_READ_UNCOMMITTED : a == SQL_ATTR_CONNECTION_DEAD ? SQL_CD_FALSE : 0;
    if (ol) *ol = sizeof(SQLUINTEGER);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLGetInfo(SQLHDBC h, SQLUSMALLINT t, SQLPOINTER v, SQLSMALLINT cap, SQLSMALLINT *len)
{
    Dbc *c = h; const char *s = NULL; int sm = 0; SQLUINTEGER u = 0;
    CLR(c);
    switch (t) {
    case SQL_DRIVER_NAME: s = "libtextodbc.so"; break;
    case SQL_DRIVER_VER: case SQL_DBMS_VER: s = "01.00.0000"; break;
    case SQL_DRIVER_ODBC_VER: s = "03.00"; break;
    case SQL_DBMS_NAME: s = "TEXT"; break;
    case SQL_DATABASE_NAME: s = c->dir; break;
    case SQL_IDENTIFIER_QUOTE_CHAR: s = "`"; break;
    case SQL_SEARCH_PATTERN_ESCAPE: s = "\\"; break;
    case SQL_CATALOG_NAME_SEPARATOR: s = "."; break;
    case SQL_CATALOG_TERM: s = "Directory"; break;
    case SQL_TABLE_TERM: s = "Table"; break;
    case SQL_DATA_SOURCE_READ_ONLY: case SQL_ACCESSIBLE_TABLES: s = "Y"; break;
    case SQL_ACCESSIBLE_PROCEDURES: case SQL_MULT_RESULT_SETS: case SQL_MULTIPLE_ACTIVE_TXN: case SQL_PROCEDURES:
    case SQL_OUTER_JOINS: case SQL_ROW_UPDATES: case SQL_COLUMN_ALIAS: case SQL_LIKE_ESCAPE_CLAUSE: s = "N"; break;
    case SQL_DATA_SOURCE_NAME: case SQL_SERVER_NAME: case SQL_USER_NAME: case SQL_KEYWORDS: case SQL_SPECIAL_CHARACTERS:
    case SQL_SCHEMA_TERM: case SQL_PROCEDURE_TERM: s = ""; break;
    case SQL_TXN_CAPABLE: sm = 1; u = SQL_TC_NONE; break;
    case SQL_CURSOR_COMMIT_BEHAVIOR: case SQL_CURSOR_ROLLBACK_BEHAVIOR: sm = 1; u = SQL_CB_PRESERVE; break;
    case SQL_IDENTIFIER_CASE: case SQL_QUOTED_IDENTIFIER_CASE: sm = 1; u = SQL_IC_MIXED; break;
    case SQL_NULL_COLLATION: sm = 1; u = SQL_NC_LOW; break;
    case SQL_FILE_USAGE: sm = 1; u = SQL_FILE_TABLE; break;
    case SQL_MAX_COLUMN_NAME_LEN: case SQL_MAX_TABLE_NAME_LEN: case SQL_MAX_IDENTIFIER_LEN: sm = 1; u = 255; break;
    case SQL_MAX_DRIVER_CONNECTIONS: case SQL_MAX_CONCURRENT_ACTIVITIES: case SQL_CONCAT_NULL_BEHAVIOR: case SQL_CORRELATION_NAME:
    case SQL_NON_NULLABLE_COLUMNS: case SQL_GROUP_BY: case SQL_CATALOG_LOCATION: case SQL_MAX_SCHEMA_NAME_LEN:
    case SQL_MAX_CATALOG_NAME_LEN: case SQL_MAX_CURSOR_NAME_LEN: case SQL_MAX_USER_NAME_LEN: case SQL_MAX_COLUMNS_IN_SELECT:
    case SQL_MAX_COLUMNS_IN_ORDER_BY: case SQL_MAX_COLUMNS_IN_TABLE: case SQL_MAX_TABLES_IN_SELECT: case SQL_ACTIVE_ENVIRONMENTS:
    case SQL_ODBC_API_CONFORMANCE: case SQL_ODBC_SQL_CONFORMANCE: case SQL_ODBC_SAG_CLI_CONFORMANCE: sm = 1; break;
    case SQL_GETDATA_EXTENSIONS: u = SQL_GD_ANY_COLUMN | SQL_GD_ANY_ORDER; break;
    case SQL_SCROLL_OPTIONS: u = SQL_SO_FORWARD_ONLY; break;
    case SQL_FORWARD_ONLY_CURSOR_ATTRIBUTES1: u = SQL_CA1_NEXT; break;
    default: break;
    }
    if (s) return outs(&c->d, s, v, cap, len);
    if (sm) { if (v) *(SQLUSMALLINT *)v = (SQLUSMALLINT)u; if (len) *len = sizeof(SQLUSMALLINT); }
    else { if (v) *(SQLUINTEGER *)v = u; if (len) *len = sizeof(SQLUINTEGER); }
    return SQL_SUCCESS;
}

/* ---------- statements ---------- */
SQLRETURN SQL_API SQLSetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)a; (void)v; (void)l; CLR(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *ol)
{
    (void)l; CLR(h);
    if (a == SQL_ATTR_APP_ROW_DESC || a == SQL_ATTR_APP_PARAM_DESC || a == SQL_ATTR_IMP_ROW_DESC || a == SQL_ATTR_IMP_PARAM_DESC)
        return err(h, "HY092", PFX "Descriptors are not supported.", NULL);
    if (v) *(SQLULEN *)v = a == SQL_ATTR_ROW_ARRAY_SIZE || a == SQL_ROWSET_SIZE ? 1 : 0;
    if (ol) *ol = sizeof(SQLULEN);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLPrepare(SQLHSTMT h, SQLCHAR *sql, SQLINTEGER l)
{
    Stmt *s = h; CLR(s); free_result(s); free(s->sql);
    s->sql = strndup((char *)sql, l == SQL_NTS ? strlen((char *)sql) : (size_t)l);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLExecute(SQLHSTMT h)
{
    Stmt *s = h; CLR(s);
    if (!s->sql) return err(&s->d, "HY010", PFX "No statement prepared.", NULL);
    return execute(s);
}
SQLRETURN SQL_API SQLExecDirect(SQLHSTMT h, SQLCHAR *sql, SQLINTEGER l) { SQLPrepare(h, sql, l); return execute(h); }
SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT h, SQLSMALLINT *n) { CLR(h); if (n) *n = (SQLSMALLINT)((Stmt *)h)->ncol; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLNumParams(SQLHSTMT h, SQLSMALLINT *n) { CLR(h); if (n) *n = 0; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLRowCount(SQLHSTMT h, SQLLEN *n) { CLR(h); if (n) *n = ((Stmt *)h)->nrow; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLMoreResults(SQLHSTMT h) { CLR(h); return SQL_NO_DATA; }
SQLRETURN SQL_API SQLCancel(SQLHSTMT h) { CLR(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLCloseCursor(SQLHSTMT h) { CLR(h); free_result(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT h, SQLUSMALLINT opt)
{
    if (opt == SQL_DROP) return SQLFreeHandle(SQL_HANDLE_STMT, h);
    CLR(h); if (opt == SQL_CLOSE) free_result(h);
    return SQL_SUCCESS;
}
static int bad_col(Stmt *s, SQLUSMALLINT c)
{
    if (c >= 1 && c <= s->ncol) return 0;
    err(&s->d, "07009", PFX "Invalid column number.", NULL);
    return 1;
}
SQLRETURN SQL_API SQLDescribeCol(SQLHSTMT h, SQLUSMALLINT c, SQLCHAR *name, SQLSMALLINT cap, SQLSMALLINT *nl,
                                 SQLSMALLINT *type, SQLULEN *size, SQLSMALLINT *dec, SQLSMALLINT *nullable)
{
    Stmt *s = h; CLR(s);
    if (bad_col(s, c)) return SQL_ERROR;
    if (type) *type = SQL_VARCHAR;
    if (size) *size = (SQLULEN)s->width[c - 1];
    if (dec) *dec = 0;
    if (nullable) *nullable = SQL_NULLABLE;
    return outs(&s->d, s->names[s->map[c - 1]], name, cap, nl);
}
SQLRETURN SQL_API SQLColAttribute(SQLHSTMT h, SQLUSMALLINT c, SQLUSMALLINT f, SQLPOINTER cv, SQLSMALLINT cap,
                                  SQLSMALLINT *sl, SQLLEN *nv)
{
    Stmt *s = h; SQLLEN n = 0; const char *str = NULL;
    CLR(s);
    if (f == SQL_DESC_COUNT || f == SQL_COLUMN_COUNT) { if (nv) *nv = s->ncol; return SQL_SUCCESS; }
    if (bad_col(s, c)) return SQL_ERROR;
    switch (f) {
    case SQL_DESC_NAME: case SQL_DESC_LABEL: case SQL_DESC_BASE_COLUMN_NAME: case SQL_COLUMN_NAME: str = s->names[s->map[c - 1]]; break;
    case SQL_DESC_TYPE_NAME: str = "VARCHAR"; break;
    case SQL_DESC_TABLE_NAME: case SQL_DESC_BASE_TABLE_NAME: case SQL_DESC_CATALOG_NAME: case SQL_DESC_SCHEMA_NAME:
    case SQL_DESC_LITERAL_PREFIX: case SQL_DESC_LITERAL_SUFFIX: case SQL_DESC_LOCAL_TYPE_NAME: str = ""; break;
    case SQL_DESC_TYPE: case SQL_DESC_CONCISE_TYPE: n = SQL_VARCHAR; break;
    case SQL_DESC_LENGTH: case SQL_DESC_OCTET_LENGTH: case SQL_DESC_DISPLAY_SIZE: case SQL_DESC_PRECISION:
    case SQL_COLUMN_LENGTH: case SQL_COLUMN_PRECISION: n = s->width[c - 1]; break;
    case SQL_DESC_NULLABLE: case SQL_COLUMN_NULLABLE: n = SQL_NULLABLE; break;
    case SQL_DESC_SEARCHABLE: n = SQL_PRED_SEARCHABLE; break;
    case SQL_DESC_UNSIGNED: n = SQL_TRUE; break;
    case SQL_DESC_UPDATABLE: n = SQL_ATTR_READONLY; break;
    default: n = 0; break;
    }
    if (str) return outs(&s->d, str, cv, cap, sl);
    if (nv) *nv = n;
    return SQL_SUCCESS;
}
/* Mono's System.Data.Odbc calls SQLColAttributeW. Without this the driver manager maps it
   to SQLColAttribute and reports 2 * (UTF-8 byte count) as the length, so non-ASCII column
   names would get trailing NULs. Length returned here: bytes of UTF-16. */
SQLRETURN SQL_API SQLColAttributeW(SQLHSTMT h, SQLUSMALLINT c, SQLUSMALLINT f, SQLPOINTER cv, SQLSMALLINT cap,
                                   SQLSMALLINT *sl, SQLLEN *nv)
{
    char tmp[1024]; unsigned short w[1024]; SQLSMALLINT l8 = -1, n; SQLRETURN r;
    r = SQLColAttribute(h, c, f, tmp, sizeof tmp, &l8, nv);
    if (!SQL_SUCCEEDED(r) || l8 < 0) return r;                /* numeric attribute */
    n = (SQLSMALLINT)to16(tmp, w);
    if (sl) *sl = (SQLSMALLINT)(n * 2);
    if (cv && cap >= 2) {
        SQLSMALLINT k = n < cap / 2 - 1 ? n : (SQLSMALLINT)(cap / 2 - 1);
        memcpy(cv, w, (size_t)k * 2); ((unsigned short *)cv)[k] = 0;
        if (k < n) { info(h, "01004", PFX "String data, right truncated."); return SQL_SUCCESS_WITH_INFO; }
    }
    return r;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT h)
{
    Stmt *s = h; CLR(s);
    if (!s->active) return err(&s->d, "24000", PFX "Invalid cursor state.", NULL);
    s->gd_col = 0; s->gd_off = 0;
    if (s->cur + 1 >= s->nrow) { s->cur = s->nrow; return SQL_NO_DATA; }
    s->cur++;
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLFetchScroll(SQLHSTMT h, SQLSMALLINT o, SQLLEN off)
{
    (void)off;
    if (o != SQL_FETCH_NEXT) return err(h, "HY106", PFX "Only forward-only cursors are supported.", NULL);
    return SQLFetch(h);
}
SQLRETURN SQL_API SQLGetData(SQLHSTMT h, SQLUSMALLINT c, SQLSMALLINT ct, SQLPOINTER v, SQLLEN cap, SQLLEN *ind)
{
    Stmt *s = h; const char *val; char *data; size_t total, unit = 1, left, k; int wide = ct == SQL_C_WCHAR;
    CLR(s);
    if (!s->active || s->cur < 0 || s->cur >= s->nrow) return err(&s->d, "24000", PFX "Invalid cursor state.", NULL);
    if (bad_col(s, c)) return SQL_ERROR;
    if (ct != SQL_C_CHAR && ct != SQL_C_WCHAR && ct != SQL_C_DEFAULT && ct != SQL_C_BINARY)
        return err(&s->d, "07006", PFX "Restricted data type attribute violation (only character data).", NULL);
    if (s->gd_col != c) { s->gd_col = c; s->gd_off = 0; }
    val = s->rows[s->idx[s->cur]][s->map[c - 1]];
    total = strlen(val);
    if (wide) {                                          /* UTF-8 -> UTF-16 */
        unsigned short *w = malloc((total + 1) * 2);
        data = (char *)w; unit = 2; total = to16(val, w) * 2;
    } else data = (char *)val;
    if (s->gd_off && s->gd_off >= total) { if (wide) free(data); return SQL_NO_DATA; }
    left = total - s->gd_off;
    if (ind) *ind = (SQLLEN)left;
    if (ct == SQL_C_BINARY) k = left < (size_t)cap ? left : (size_t)cap;
    else k = cap >= (SQLLEN)unit ? ((size_t)cap / unit - 1) * unit : 0, k = left < k ? left : k;
    if (v && cap > 0) {
        memcpy(v, data + s->gd_off, k);
        if (ct != SQL_C_BINARY && cap >= (SQLLEN)unit) memset((char *)v + k, 0, unit);
    }
    s->gd_off += k;
    if (wide) free(data);
    if (k < left) { info(&s->d, "01004", PFX "String data, right truncated."); return SQL_SUCCESS_WITH_INFO; }
    if (!total) s->gd_off = 1;                          /* next call: SQL_NO_DATA */
    return SQL_SUCCESS;
}

/* ---------- diagnostics API ---------- */
SQLRETURN SQL_API SQLGetDiagRec(SQLSMALLINT t, SQLHANDLE h, SQLSMALLINT rec, SQLCHAR *st, SQLINTEGER *native,
                                SQLCHAR *msg, SQLSMALLINT cap, SQLSMALLINT *len)
{
    Diag *d = h, tmp; (void)t;
    if (!d || rec != 1 || !d->has) return SQL_NO_DATA;
    if (st) memcpy(st, d->state, 6);
    if (native) *native = -1;
    return outs(&tmp, d->msg, msg, cap, len);
}
SQLRETURN SQL_API SQLGetDiagField(SQLSMALLINT t, SQLHANDLE h, SQLSMALLINT rec, SQLSMALLINT f, SQLPOINTER v,
                                  SQLSMALLINT cap, SQLSMALLINT *len)
{
    Diag *d = h, tmp; (void)t;
    if (!d) return SQL_INVALID_HANDLE;
    if (rec == 0) {
        if (f == SQL_DIAG_NUMBER) { if (v) *(SQLINTEGER *)v = d->has; return SQL_SUCCESS; }
        if (f == SQL_DIAG_RETURNCODE) { if (v) *(SQLRETURN *)v = d->has ? SQL_ERROR : SQL_SUCCESS; return SQL_SUCCESS; }
        return SQL_ERROR;
    }
    if (rec != 1 || !d->has) return SQL_NO_DATA;
    switch (f) {
    case SQL_DIAG_SQLSTATE: return outs(&tmp, d->state, v, cap, len);
    case SQL_DIAG_MESSAGE_TEXT: return outs(&tmp, d->msg, v, cap, len);
    case SQL_DIAG_NATIVE: if (v) *(SQLINTEGER *)v = -1; return SQL_SUCCESS;
    case SQL_DIAG_CLASS_ORIGIN: case SQL_DIAG_SUBCLASS_ORIGIN: return outs(&tmp, "ODBC 3.0", v, cap, len);
    case SQL_DIAG_CONNECTION_NAME: case SQL_DIAG_SERVER_NAME: return outs(&tmp, "", v, cap, len);
    default: return SQL_ERROR;
    }
}
