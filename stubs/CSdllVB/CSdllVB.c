/*
 * Stand-in for the native Collaborative Stage library CSdllVB.dll (the CStage_VB_* entry points
 * that 020_AbstractPlusInterOp/src/CStage.vb declares). A plain Collaborative Stage engine over the
 * schema data file CSSchemas.txt that sits beside this library: schemas chosen by site and
 * histology, their numbered tables (titles, patterns, rows, notes, footnotes) and the display-code
 * lists. Calculate looks the card's inputs up in the schema's tables and derives AJCC 6 and 7 T, N,
 * M and stage group and Summary Stage 1977/2000, setting the CS error bits for what it cannot
 * derive. Strings come in as the in-place buffers of VB's ByVal String (a char* of the given
 * length); results are written null-terminated.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stddef.h>

/* The data card, byte for byte as CStage.tDatacard marshals it (ANSI: one byte a Char). */
typedef struct {
    char hist[4], site[5], diagnosis_year[4], csver_original[6];
    char behav, grade, age[3], lvi, tsize[3], ext[3], exteval, nodes[3], nodeseval;
    char lnpos[2], lnexam[2], mets[2], metseval;
    char ssf[25][3];
    char t[12], tdescr[4], n[12], ndescr[4], m[12], mdescr[4], ajcc[12];
    char ajcc7_t[12], ajcc7_tdescr[4], ajcc7_n[12], ajcc7_ndescr[4], ajcc7_m[12], ajcc7_mdescr[4], ajcc7_stage[12];
    char t77[8], n77[8], m77[8], ss77[8], t2000[8], n2000[8], m2000[8], ss2000[8];
    char stor_t[3], stor_tdescr[3], stor_n[3], stor_ndescr[3], stor_m[3], stor_mdescr[3], stor_ajcc[3];
    char stor_ajcc7_t[4], stor_ajcc7_tdescr[3], stor_ajcc7_n[4], stor_ajcc7_ndescr[3], stor_ajcc7_m[4], stor_ajcc7_mdescr[3], stor_ajcc7_stage[4];
    char stor_ss77[3], stor_ss2000[3];
    int ErrorCode;
    char messages[3000];
} tDatacard;

/* Error bits, as CStage.vb reads them. */
enum {
    NONFAILMSG = 1, EXTAJCCFAIL = 2, NODESAJCCFAIL = 4, METSAJCCFAIL = 8, EXTEVALFAIL = 16,
    NODESEVALFAIL = 32, METSEVALFAIL = 64, STAGEAJCCFAIL = 128, EXT77FAIL = 256, NODES77FAIL = 512,
    METS77FAIL = 1024, STAGE77FAIL = 2048, EXT2000FAIL = 4096, NODES2000FAIL = 8192,
    METS2000FAIL = 16384, STAGE2000FAIL = 32768, SITEFAIL = 65536, HISTFAIL = 131072,
    DISCRIMINATORFAIL = 262144, VERSIONFAIL = 524288, EXTAJCC7FAIL = 1048576,
    NODESAJCC7FAIL = 2097152, METSAJCC7FAIL = 4194304, EXTEVALAJCC7FAIL = 8388608,
    NODESEVALAJCC7FAIL = 16777216, METSEVALAJCC7FAIL = 33554432, STAGEAJCC7FAIL = 67108864
};

/* Table numbers of a schema: the inputs 1-9, SSF1-25 as 10-34, the stage groups 35 and 36. */
enum { T_TSIZE = 1, T_EXT, T_EXTEVAL, T_NODES, T_NODESEVAL, T_LNPOS, T_LNEXAM, T_METS, T_METSEVAL,
       T_SSF1 = 10, T_SSF25 = 34, T_STAGE7 = 35, T_STAGE6 = 36 };

typedef struct { int ncells; char **cells; } Row;
typedef struct {
    int number, a, b, c;
    char *title, *subtitle, *pattern, *deschead;
    int nheads; char **heads;
    int nrows; Row *rows;
    int nnotes; char **notes;
    int nfoots; char **foots;
} Table;
typedef struct { char *name, *sites, *hists, *disc; int ntables; Table *tables; } Schema;
typedef struct { int list; char *stor, *disp; } Display;

static int loaded;
static char version[16] = "", timestamp[32] = "";
static int nschemas; static Schema *schemas;
static int ndisplays; static Display *displays;
static Table na_table; /* an SSF the schema does not use: the single row 988 */

static char *dup_text(const char *s)
{
    /* "\n" in the data file stands for a line break. */
    char *r = malloc(strlen(s) + 1), *o = r;
    for (; *s; s++) {
        if (s[0] == '\\' && s[1] == 'n') { *o++ = '\n'; s++; } else *o++ = *s;
    }
    *o = 0;
    return r;
}

static int split(char *line, char **f, int max)
{
    int n = 0;
    char *p = line;
    f[n++] = p;
    while ((p = strchr(p, '|')) && n < max) { *p++ = 0; f[n++] = p; }
    return n;
}

static void set_pattern(Table *t, const char *pattern)
{
    t->pattern = dup_text(pattern);
    t->a = 1; t->b = 1; t->c = 0;
    sscanf(pattern, "%d-%d-%d", &t->a, &t->b, &t->c);
}

static void load(void)
{
    Dl_info info;
    char path[4096], line[8192];
    FILE *fp;
    Schema *s = NULL;
    Table *t = NULL;

    if (loaded) return;
    loaded = 1;
    na_table.number = 0; na_table.title = "Site-Specific Factor"; na_table.subtitle = "";
    set_pattern(&na_table, "1-1-0");
    na_table.deschead = "Description"; na_table.nheads = 1;
    na_table.heads = malloc(sizeof(char *)); na_table.heads[0] = "Code";
    na_table.nrows = 1; na_table.rows = malloc(sizeof(Row));
    na_table.rows[0].ncells = 2; na_table.rows[0].cells = malloc(2 * sizeof(char *));
    na_table.rows[0].cells[0] = "988"; na_table.rows[0].cells[1] = "Not applicable for this schema";

    if (!dladdr((void *)load, &info) || !info.dli_fname) return;
    snprintf(path, sizeof path, "%s", info.dli_fname);
    char *slash = strrchr(path, '/');
    if (slash) strcpy(slash + 1, "CSSchemas.txt"); else strcpy(path, "CSSchemas.txt");
    if (!(fp = fopen(path, "r"))) return;
    while (fgets(line, sizeof line, fp)) {
        char *f[64];
        int n;
        line[strcspn(line, "\r\n")] = 0;
        if (!line[0] || line[0] == '#') continue;
        n = split(line, f, 64);
        if (!strcmp(f[0], "VERSION") && n > 1) snprintf(version, sizeof version, "%s", f[1]);
        else if (!strcmp(f[0], "TIMESTAMP") && n > 1) snprintf(timestamp, sizeof timestamp, "%s", f[1]);
        else if (!strcmp(f[0], "DISPLAY") && n > 3) {
            displays = realloc(displays, (ndisplays + 1) * sizeof(Display));
            displays[ndisplays].list = atoi(f[1]);
            displays[ndisplays].stor = dup_text(f[2]);
            displays[ndisplays].disp = dup_text(f[3]);
            ndisplays++;
        } else if (!strcmp(f[0], "SCHEMA") && n > 3) {
            schemas = realloc(schemas, (nschemas + 1) * sizeof(Schema));
            s = &schemas[nschemas++];
            memset(s, 0, sizeof *s);
            s->name = dup_text(f[1]); s->sites = dup_text(f[2]); s->hists = dup_text(f[3]);
            s->disc = dup_text(n > 4 ? f[4] : "");
            t = NULL;
        } else if (!strcmp(f[0], "TABLE") && s && n > 6) {
            s->tables = realloc(s->tables, (s->ntables + 1) * sizeof(Table));
            t = &s->tables[s->ntables++];
            memset(t, 0, sizeof *t);
            t->number = atoi(f[1]);
            t->title = dup_text(f[2]); t->subtitle = dup_text(f[3]);
            set_pattern(t, f[4]);
            for (char *h = strtok(f[5], ";"); h; h = strtok(NULL, ";")) {
                t->heads = realloc(t->heads, (t->nheads + 1) * sizeof(char *));
                t->heads[t->nheads++] = dup_text(h);
            }
            t->deschead = dup_text(f[6]);
        } else if (!strcmp(f[0], "ROW") && t) {
            Row *r;
            t->rows = realloc(t->rows, (t->nrows + 1) * sizeof(Row));
            r = &t->rows[t->nrows++];
            r->ncells = n - 1;
            r->cells = malloc((n - 1) * sizeof(char *));
            for (int i = 1; i < n; i++) r->cells[i - 1] = dup_text(f[i]);
        } else if (!strcmp(f[0], "NOTE") && t && n > 1) {
            t->notes = realloc(t->notes, (t->nnotes + 1) * sizeof(char *));
            t->notes[t->nnotes++] = dup_text(f[1]);
        } else if (!strcmp(f[0], "FOOTNOTE") && t && n > 1) {
            t->foots = realloc(t->foots, (t->nfoots + 1) * sizeof(char *));
            t->foots[t->nfoots++] = dup_text(f[1]);
        }
    }
    fclose(fp);
}

/* Copies text into a caller's buffer of length len, null-terminated. */
static int put(char *buf, int len, const char *text)
{
    int n;
    if (!buf || len <= 0) return -1;
    n = (int)strlen(text);
    if (n > len - 1) n = len - 1;
    memcpy(buf, text, n);
    buf[n] = 0;
    return 0;
}

/* A card field: trimmed copy of its fixed-width characters. */
static void field(const char *src, int width, char *out)
{
    int i = 0, j;
    while (i < width && (src[i] == ' ' || src[i] == 0)) i++;
    for (j = 0; i < width && src[i]; i++) out[j++] = src[i];
    while (j > 0 && out[j - 1] == ' ') j--;
    out[j] = 0;
}

/* Writes a result into a card field: the text, then nulls to the end. */
static void out(char *dst, int width, const char *text)
{
    int n = (int)strlen(text);
    if (n > width) n = width;
    memcpy(dst, text, n);
    memset(dst + n, 0, width - n);
}

static void trim_copy(const char *src, char *out_, int max)
{
    while (*src == ' ') src++;
    snprintf(out_, max, "%s", src);
    for (int j = (int)strlen(out_); j > 0 && (out_[j - 1] == ' ' || out_[j - 1] == 0); j--) out_[j - 1] = 0;
}

/* Is code inside a list of codes and ranges like "C500-C509,C619" or "001-005"? */
static int in_list(const char *list, const char *code)
{
    char buf[1024], *tok, *save;
    size_t len = strlen(code);
    if (!len) return 0;
    snprintf(buf, sizeof buf, "%s", list);
    for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        char *dash = strchr(tok, '-');
        while (*tok == ' ') tok++;
        if (dash && dash != tok) {
            *dash = 0;
            if (strlen(tok) == len && strlen(dash + 1) == len &&
                strcasecmp(code, tok) >= 0 && strcasecmp(code, dash + 1) <= 0) return 1;
        } else if (!strcasecmp(tok, code)) return 1;
    }
    return 0;
}

/* A stage-table cell: "*" any, "T1*" a prefix, "N1,N2" a list, else the code itself. */
static int cell_matches(const char *cell, const char *value)
{
    char buf[256], *tok, *save;
    snprintf(buf, sizeof buf, "%s", cell);
    for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        size_t l = strlen(tok);
        if (!strcmp(tok, "*")) return 1;
        if (l && tok[l - 1] == '*' && !strncmp(tok, value, l - 1)) return 1;
        if (!strcmp(tok, value)) return 1;
    }
    return 0;
}

static Schema *schema_at(int number)
{
    load();
    return number >= 1 && number <= nschemas ? &schemas[number - 1] : NULL;
}

static Table *table_at(int schema_number, int table_number)
{
    Schema *s = schema_at(schema_number);
    if (!s) return NULL;
    for (int i = 0; i < s->ntables; i++)
        if (s->tables[i].number == table_number) return &s->tables[i];
    if (table_number >= T_SSF1 && table_number <= T_SSF25) return &na_table;
    return NULL;
}

/* The row whose code (first cell) holds the value, or NULL. */
static Row *find_row(Table *t, const char *code)
{
    if (!t || !code[0]) return NULL;
    for (int i = 0; i < t->nrows; i++)
        if (t->rows[i].ncells > 0 && in_list(t->rows[i].cells[0], code)) return &t->rows[i];
    return NULL;
}

static const char *cell(Row *r, int i) { return r && i < r->ncells ? r->cells[i] : ""; }

static const char *to_storage(int list, const char *disp)
{
    for (int i = 0; i < ndisplays; i++)
        if (displays[i].list == list && !strcmp(displays[i].disp, disp)) return displays[i].stor;
    return "";
}

/* Summary stage codes by their storage value: 0 in situ, 1 local, 2 regional by extension,
   3 regional nodes, 4 both, 7 distant, 9 unknown. */
static int ss_value(int list, const char *disp)
{
    const char *s = to_storage(list, disp);
    return s[0] ? atoi(s) : 0;
}

static const char *ss_display(int list, int value)
{
    char v[8];
    snprintf(v, sizeof v, "%d", value);
    for (int i = 0; i < ndisplays; i++)
        if (displays[i].list == list && !strcmp(displays[i].stor, v)) return displays[i].disp;
    return "";
}

static int ss_combine(int e, int n, int m)
{
    if (e == 7 || n == 7 || m == 7) return 7;
    if (e == 9 || n == 9 || m == 9) return 9;
    if (n == 3 && e == 2) return 4;
    if (n == 3) return 3;
    return e;
}

static void msg(tDatacard *dc, const char *fmt, const char *a, const char *b)
{
    size_t used = strnlen(dc->messages, sizeof dc->messages);
    if (used >= sizeof dc->messages - 1) return;
    snprintf(dc->messages + used, sizeof dc->messages - used, fmt, a, b);
}

static int find_schema(const char *site, const char *hist, const char *disc)
{
    int site_found = 0, first = 0;
    load();
    for (int i = 0; i < nschemas; i++) {
        if (!in_list(schemas[i].sites, site)) continue;
        site_found = 1;
        if (!in_list(schemas[i].hists, hist)) continue;
        if (!schemas[i].disc[0] || in_list(schemas[i].disc, disc)) return i + 1;
        if (!first) first = i + 1;
    }
    /* Several schemas share the site and histology and the discriminator picks none: the
       schema number is packed with the discriminator's table (SSF25) so the caller shows it. */
    if (first) return first * 65536 + T_SSF25;
    return site_found ? -2 : -1;
}

/* ---- entry points ---- */

int CStage_VB_get_version(char *buf, int l) { load(); return put(buf, l, version); }

int CStage_VB_get_timestamp(char *buf, int l) { load(); return put(buf, l, timestamp); }

short CStage_VB_get_number_of_schemas(void) { load(); return (short)nschemas; }

int CStage_VB_get_schema_number(char *site, char *hist, char *disc)
{
    char s[16], h[16], d[16];
    trim_copy(site ? site : "", s, sizeof s);
    trim_copy(hist ? hist : "", h, sizeof h);
    trim_copy(disc ? disc : "", d, sizeof d);
    int r = find_schema(s, h, d);
    return r > 0 ? r : 0;
}

int CStage_VB_get_schema_name(int schema, char *buf, int l)
{
    Schema *s = schema_at(schema);
    return s ? put(buf, l, s->name) : -1;
}

int CStage_VB_get_number_of_tables(int schema)
{
    Schema *s = schema_at(schema);
    return s ? s->ntables : 0;
}

int CStage_VB_get_number_of_rows(int schema, int table)
{
    Table *t = table_at(schema, table);
    return t ? t->nrows : 0;
}

int CStage_VB_get_table_pattern(int schema, int table, char *buf, int l)
{
    Table *t = table_at(schema, table);
    return t ? put(buf, l, t->pattern) : -1;
}

int CStage_VB_get_table_title(int schema, int table, char *buf, int l)
{
    Table *t = table_at(schema, table);
    return t ? put(buf, l, t->title) : -1;
}

int CStage_VB_get_table_subtitle(int schema, int table, char *buf, int l)
{
    Table *t = table_at(schema, table);
    return t ? put(buf, l, t->subtitle) : -1;
}

int CStage_VB_get_descrip_col_header(int schema, int table, char *buf, int l)
{
    Table *t = table_at(schema, table);
    return t ? put(buf, l, t->deschead) : -1;
}

/* Code columns are numbered from 1 and do not count the description column. */
int CStage_VB_get_code_col_header(int schema, int table, int column, char *buf, int l)
{
    Table *t = table_at(schema, table);
    if (!t || column < 1 || column > t->nheads) return -1;
    return put(buf, l, t->heads[column - 1]);
}

/* Rows from 1. Cells are stored in column order with the description at column a + 1. */
int CStage_VB_get_description_string(int schema, int table, int row, char *buf, int l)
{
    Table *t = table_at(schema, table);
    if (!t || row < 1 || row > t->nrows) return -1;
    return put(buf, l, cell(&t->rows[row - 1], t->a));
}

int CStage_VB_get_code_string(int schema, int table, int row, int code_cell, char *buf, int l)
{
    Table *t = table_at(schema, table);
    int col;
    if (!t || row < 1 || row > t->nrows || code_cell < 1 || code_cell > t->a + t->c) return -1;
    col = code_cell <= t->a ? code_cell - 1 : code_cell;
    return put(buf, l, cell(&t->rows[row - 1], col));
}

int CStage_VB_code_is_valid(int schema, int table, int code_cell, char *code)
{
    char c[32];
    Table *t = table_at(schema, table);
    if (!t || code_cell != 1) return 0;
    trim_copy(code ? code : "", c, sizeof c);
    return find_row(t, c) != NULL;
}

int CStage_VB_get_number_of_notes(int schema, int table)
{
    Table *t = table_at(schema, table);
    return t ? t->nnotes : 0;
}

int CStage_VB_get_table_note(int schema, int table, int note, char *buf, int l)
{
    Table *t = table_at(schema, table);
    if (!t || note < 1 || note > t->nnotes) return -1;
    return put(buf, l, t->notes[note - 1]);
}

int CStage_VB_get_number_of_footnotes(int schema, int table)
{
    Table *t = table_at(schema, table);
    return t ? t->nfoots : 0;
}

int CStage_VB_get_table_footnote(int schema, int table, int footnote, char *buf, int l)
{
    Table *t = table_at(schema, table);
    if (!t || footnote < 1 || footnote > t->nfoots) return -1;
    return put(buf, l, t->foots[footnote - 1]);
}

int CStage_VB_get_display_code(int list, char *storage, char *buf, int l)
{
    char s[32];
    load();
    trim_copy(storage ? storage : "", s, sizeof s);
    for (int i = 0; i < ndisplays; i++)
        if (displays[i].list == list && !strcmp(displays[i].stor, s)) return put(buf, l, displays[i].disp);
    return -1;
}

/* 1 input, 2 stage table, 3 site-specific factor. */
int CStage_VB_get_table_role(int schema, int table)
{
    if (!table_at(schema, table)) return 0;
    return table >= T_STAGE7 ? 2 : table >= T_SSF1 ? 3 : 1;
}

int CStage_VB_get_table_usage(int schema, int table) { return table_at(schema, table) ? 1 : 0; }

int CStage_VB_get_table_currency(int schema, int table) { return table_at(schema, table) ? 1 : 0; }

int CStage_VB_clear_datacard(tDatacard *dc)
{
    memset(dc, ' ', offsetof(tDatacard, ErrorCode));
    dc->ErrorCode = 0;
    memset(dc->messages, 0, sizeof dc->messages);
    return 0;
}

/* Sets the bits of the inputs that are blank or not a code of their table. */
int CStage_VB_validate_inputs(int schema, tDatacard *dc, int *input_flags, int *ssf_flags)
{
    char v[8];
    const struct { const char *src; int width, table; } in[] = {
        {dc->tsize, 3, T_TSIZE}, {dc->ext, 3, T_EXT}, {&dc->exteval, 1, T_EXTEVAL},
        {dc->nodes, 3, T_NODES}, {&dc->nodeseval, 1, T_NODESEVAL}, {dc->lnpos, 2, T_LNPOS},
        {dc->lnexam, 2, T_LNEXAM}, {dc->mets, 2, T_METS}, {&dc->metseval, 1, T_METSEVAL}};
    *input_flags = 0; *ssf_flags = 0;
    if (!schema_at(schema)) return -1;
    for (int i = 0; i < 9; i++) {
        field(in[i].src, in[i].width, v);
        if (!find_row(table_at(schema, in[i].table), v)) *input_flags |= 1 << i;
    }
    for (int i = 0; i < 25; i++) {
        field(dc->ssf[i], 3, v);
        if (!find_row(table_at(schema, T_SSF1 + i), v)) *ssf_flags |= 1 << i;
    }
    return (*input_flags || *ssf_flags) ? 1 : 0;
}

int CStage_VB_calculate(tDatacard *dc)
{
    char site[8], hist[8], disc[8], ver[8], v[8];
    char tsz[8], ext[8], exev[8], nod[8], noev[8], mets[8], meev[8];
    int schema;
    Row *rts, *rext, *rexev, *rnod, *rnoev, *rmets, *rmeev;

    dc->ErrorCode = 0;
    memset(dc->messages, 0, sizeof dc->messages);
    field(dc->site, 5, site); field(dc->hist, 4, hist); field(dc->ssf[24], 3, disc);
    field(dc->csver_original, 6, ver);
    load();

    if (ver[0] && (strspn(ver, "0123456789") != strlen(ver) || strcmp(ver, version) > 0)) {
        dc->ErrorCode |= VERSIONFAIL;
        msg(dc, "CS Version Input Original %s is not a version of this algorithm (%s).\n", ver, version);
    }
    schema = find_schema(site, hist, disc);
    if (schema == -1) {
        dc->ErrorCode |= SITEFAIL;
        msg(dc, "No schema for site %s%s.\n", site, "");
        return dc->ErrorCode;
    }
    if (schema == -2) {
        dc->ErrorCode |= HISTFAIL;
        msg(dc, "No schema for histology %s at site %s.\n", hist, site);
        return dc->ErrorCode;
    }
    if (schema > 65535) {
        dc->ErrorCode |= DISCRIMINATORFAIL;
        msg(dc, "SSF25 (schema discriminator) %s does not select a schema for site %s.\n", disc, site);
        return dc->ErrorCode;
    }

    field(dc->tsize, 3, tsz); field(dc->ext, 3, ext); field(&dc->exteval, 1, exev);
    field(dc->nodes, 3, nod); field(&dc->nodeseval, 1, noev);
    field(dc->mets, 2, mets); field(&dc->metseval, 1, meev);
    rts = find_row(table_at(schema, T_TSIZE), tsz);
    rext = find_row(table_at(schema, T_EXT), ext);
    rexev = find_row(table_at(schema, T_EXTEVAL), exev);
    rnod = find_row(table_at(schema, T_NODES), nod);
    rnoev = find_row(table_at(schema, T_NODESEVAL), noev);
    rmets = find_row(table_at(schema, T_METS), mets);
    rmeev = find_row(table_at(schema, T_METSEVAL), meev);

    /* T: the extension row maps it, or "^" sends it to the tumor size row. */
    const char *t7 = cell(rext, 2), *t6 = cell(rext, 3);
    if (rext && !strcmp(t7, "^")) t7 = rts ? cell(rts, 2) : "";
    if (rext && !strcmp(t6, "^")) t6 = rts ? cell(rts, 3) : "";
    if (!rext) msg(dc, "CS Extension '%s' is not a code of schema %s.\n", ext, schemas[schema - 1].name);
    else if (!t7[0]) msg(dc, "CS Tumor Size '%s' is not a code of schema %s.\n", tsz, schemas[schema - 1].name);
    if (!t7[0]) dc->ErrorCode |= EXTAJCC7FAIL;
    if (!t6[0]) dc->ErrorCode |= EXTAJCCFAIL;
    if (!rext) dc->ErrorCode |= EXT77FAIL | EXT2000FAIL;
    if (!rnod) {
        dc->ErrorCode |= NODESAJCCFAIL | NODESAJCC7FAIL | NODES77FAIL | NODES2000FAIL;
        msg(dc, "CS Lymph Nodes '%s' is not a code of schema %s.\n", nod, schemas[schema - 1].name);
    }
    if (!rmets) {
        dc->ErrorCode |= METSAJCCFAIL | METSAJCC7FAIL | METS77FAIL | METS2000FAIL;
        msg(dc, "CS Mets at DX '%s' is not a code of schema %s.\n", mets, schemas[schema - 1].name);
    }
    if (!rexev) { dc->ErrorCode |= EXTEVALFAIL | EXTEVALAJCC7FAIL; msg(dc, "CS Tumor Size/Ext Eval '%s' is not a code of schema %s.\n", exev, schemas[schema - 1].name); }
    if (!rnoev) { dc->ErrorCode |= NODESEVALFAIL | NODESEVALAJCC7FAIL; msg(dc, "CS Reg Nodes Eval '%s' is not a code of schema %s.\n", noev, schemas[schema - 1].name); }
    if (!rmeev) { dc->ErrorCode |= METSEVALFAIL | METSEVALAJCC7FAIL; msg(dc, "CS Mets Eval '%s' is not a code of schema %s.\n", meev, schemas[schema - 1].name); }

    /* AJCC 7 (lists 10-13) and AJCC 6 (lists 1-4); descriptors share lists 7-9. */
    for (int ed = 7; ed >= 6; ed -= 1) {
        int c = ed == 7 ? 2 : 3;
        const char *T = ed == 7 ? t7 : t6, *N = cell(rnod, c), *M = cell(rmets, c);
        const char *stage = "";
        Table *st = table_at(schema, ed == 7 ? T_STAGE7 : T_STAGE6);
        if (T[0] && N[0] && M[0] && st)
            for (int i = 0; i < st->nrows; i++) {
                Row *r = &st->rows[i];
                if (cell_matches(cell(r, 0), T) && cell_matches(cell(r, 1), N) && cell_matches(cell(r, 2), M)) {
                    stage = cell(r, st->a + 1);
                    break;
                }
            }
        if (!stage[0]) dc->ErrorCode |= ed == 7 ? STAGEAJCC7FAIL : STAGEAJCCFAIL;
        if (ed == 7) {
            if (T[0]) { out(dc->ajcc7_t, 12, T); out(dc->stor_ajcc7_t, 4, to_storage(10, T)); }
            if (N[0]) { out(dc->ajcc7_n, 12, N); out(dc->stor_ajcc7_n, 4, to_storage(11, N)); }
            if (M[0]) { out(dc->ajcc7_m, 12, M); out(dc->stor_ajcc7_m, 4, to_storage(12, M)); }
            if (stage[0]) { out(dc->ajcc7_stage, 12, stage); out(dc->stor_ajcc7_stage, 4, to_storage(13, stage)); }
            if (rexev) { out(dc->ajcc7_tdescr, 4, cell(rexev, 2)); out(dc->stor_ajcc7_tdescr, 3, to_storage(7, cell(rexev, 2))); }
            if (rnoev) { out(dc->ajcc7_ndescr, 4, cell(rnoev, 2)); out(dc->stor_ajcc7_ndescr, 3, to_storage(8, cell(rnoev, 2))); }
            if (rmeev) { out(dc->ajcc7_mdescr, 4, cell(rmeev, 2)); out(dc->stor_ajcc7_mdescr, 3, to_storage(9, cell(rmeev, 2))); }
        } else {
            if (T[0]) { out(dc->t, 12, T); out(dc->stor_t, 3, to_storage(1, T)); }
            if (N[0]) { out(dc->n, 12, N); out(dc->stor_n, 3, to_storage(2, N)); }
            if (M[0]) { out(dc->m, 12, M); out(dc->stor_m, 3, to_storage(3, M)); }
            if (stage[0]) { out(dc->ajcc, 12, stage); out(dc->stor_ajcc, 3, to_storage(4, stage)); }
            if (rexev) { out(dc->tdescr, 4, cell(rexev, 3)); out(dc->stor_tdescr, 3, to_storage(7, cell(rexev, 3))); }
            if (rnoev) { out(dc->ndescr, 4, cell(rnoev, 3)); out(dc->stor_ndescr, 3, to_storage(8, cell(rnoev, 3))); }
            if (rmeev) { out(dc->mdescr, 4, cell(rmeev, 3)); out(dc->stor_mdescr, 3, to_storage(9, cell(rmeev, 3))); }
        }
    }

    /* Summary Stage 1977 (list 5, map column 4) and 2000 (list 6, map column 5). */
    for (int k = 0; k < 2; k++) {
        int list = k ? 6 : 5, c = k ? 5 : 4;
        char *T = k ? dc->t2000 : dc->t77, *N = k ? dc->n2000 : dc->n77, *M = k ? dc->m2000 : dc->m77;
        char *SS = k ? dc->ss2000 : dc->ss77, *stor = k ? dc->stor_ss2000 : dc->stor_ss77;
        if (rext) out(T, 8, cell(rext, c));
        if (rnod) out(N, 8, cell(rnod, c));
        if (rmets) out(M, 8, cell(rmets, c));
        if (rext && rnod && rmets) {
            int ss = ss_combine(ss_value(list, cell(rext, c)), ss_value(list, cell(rnod, c)), ss_value(list, cell(rmets, c)));
            out(SS, 8, ss_display(list, ss));
            snprintf(v, sizeof v, "%d", ss);
            out(stor, 3, v);
        } else dc->ErrorCode |= k ? STAGE2000FAIL : STAGE77FAIL;
    }
    if (dc->messages[0] && !(dc->ErrorCode & ~NONFAILMSG)) dc->ErrorCode |= NONFAILMSG;
    return dc->ErrorCode;
}

_Static_assert(offsetof(tDatacard, ErrorCode) == 356, "tDatacard layout");
_Static_assert(sizeof(tDatacard) == 3360, "tDatacard size");
