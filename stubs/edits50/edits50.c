/*
 * Stands in for edits50.dll, the EDITS 5.0 engine that 016's APIWrapper calls (built as
 * libedits50.so beside the assemblies). It opens an EDITS metafile (an SQLite file with the EE_*
 * tables), answers the cursor and table calls with SQL on it, and runs an edit set's edits on a
 * fixed-width record. An edit here is a plain rule kept in EE_Edits (RuleType/RuleValue) applied
 * to each of its fields: NOTBLANK (the field must not be blank), PATTERN (the field must match
 * a GLOB pattern) or CODES (the field must be one of a comma-separated list of codes). It is not
 * the EDITS language.
 *
 * Engine errors are kept per metafile index (index -1 for a failed Edit_Initialize); each call
 * clears them before it starts, Edit_GetEngineErrors/Edit_GetEngineErrorsCount read them.
 */
#include <ctype.h>
#include <dirent.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sqlite3.h>

typedef void (*CallbackRunEdits)(void *self, const char *edit_tag, const char *edit_name, const char *admin_code, const char *error_type, const char *message);
typedef void (*CallbackDisplayDataRecord)(void *self, int pkey, int start_pos, int field_number, int field_macro_order, const char *field_name, const char *display_name, int field_length, const char *data_type, const char *value);
typedef void (*CallbackReadData)(void *self, const char *table, int pkey, int col_order, const char *field_name, const char *data_type, const char *value);
typedef void (*CallbackPKeys)(void *self, const char *table, int pkey);
typedef void (*CallbackTableStructure)(void *self, const char *table, int column_order, const char *field_name, const char *data_type, const char *nullability, int is_trigger_field, const char *default_value, const char *check_limit_to_list, const char *check_between);
typedef void (*CallbackGetTableNames)(void *self, const char *table);
typedef void (*CallbackDebugFunction)(void *self, int line_number, int line_executed, const char *text);
typedef void (*CallbackDebugVarsFunction)(void *self, int line_number, int iteration, const char *variable, const char *value, int is_string_var);
typedef void (*CallbackDebugFieldsFunction)(void *self, const char *field_name);

#define MAX_ERRORS 32

typedef struct Cursor {
    char *name;
    sqlite3_stmt *stmt;
    int rows, cols, has_row;
    struct Cursor *next;
} Cursor;

/* Options set for one edit of a loaded edit set (Edit_SetEditOptions). */
typedef struct Option {
    char *editset_tag, *edit_tag;
    int suppress, skip_empty, skip_fail, no_skip;
    struct Option *next;
} Option;

typedef struct {
    int used;
    sqlite3 *db;
    Cursor *cursors;
    Option *options;
    char *record, *layout_tag; /* the current record (last run or Edit_UpdateRecordByTag) */
    char *errors[MAX_ERRORS];
    int nerrors;
} Metafile;

static Metafile *files = NULL;
static int nfiles = 0;
static Metafile init_errors; /* errors of a failed Edit_Initialize (index -1) */

static Metafile *slot(int index) { return (index >= 0 && index < nfiles && files[index].used) ? &files[index] : NULL; }
static Metafile *err_slot(int index) { Metafile *m = slot(index); return m ? m : &init_errors; }

static void clear_errors(Metafile *m)
{
    for (int i = 0; i < m->nerrors; i++) free(m->errors[i]);
    m->nerrors = 0;
}

static void add_error(Metafile *m, const char *fmt, ...)
{
    char buf[1024];
    va_list ap;
    va_start(ap, fmt);
    vsnprintf(buf, sizeof buf, fmt, ap);
    va_end(ap);
    if (m->nerrors < MAX_ERRORS) m->errors[m->nerrors++] = strdup(buf);
}

/* Starts a call on a metafile: clears its errors; NULL (with an error at -1) when not open. */
static Metafile *begin(int index)
{
    Metafile *m = slot(index);
    clear_errors(err_slot(index));
    if (!m) add_error(&init_errors, "Metafile index %d is not open.", index);
    return m;
}

static void set_str(char **dst, const char *src)
{
    free(*dst);
    *dst = src ? strdup(src) : NULL;
}

static const char *text_or_empty(const unsigned char *s) { return s ? (const char *)s : ""; }

/* The program names files Windows-style (\ separators, any case): find the file as it is here. */
static void resolve_path(const char *in, char *out, size_t size)
{
    char path[4096], built[4096] = "";
    struct stat st;
    snprintf(path, sizeof path, "%s", in);
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
    if (stat(path, &st) == 0) { snprintf(out, size, "%s", path); return; }
    if (path[0] == '/') strcpy(built, "/");
    char *save = NULL;
    for (char *part = strtok_r(path, "/", &save); part; part = strtok_r(NULL, "/", &save)) {
        char candidate[4096];
        snprintf(candidate, sizeof candidate, "%s%s%s", built, (built[0] && built[strlen(built) - 1] != '/') ? "/" : "", part);
        if (stat(candidate, &st) != 0) {
            DIR *dir = opendir(built[0] ? built : ".");
            struct dirent *entry;
            while (dir && (entry = readdir(dir)) != NULL) {
                if (strcasecmp(entry->d_name, part) == 0) {
                    snprintf(candidate, sizeof candidate, "%s%s%s", built, (built[0] && built[strlen(built) - 1] != '/') ? "/" : "", entry->d_name);
                    break;
                }
            }
            if (dir) closedir(dir);
        }
        snprintf(built, sizeof built, "%s", candidate);
    }
    snprintf(out, size, "%s", built);
}

static sqlite3_stmt *prepare(Metafile *m, const char *sql)
{
    sqlite3_stmt *stmt = NULL;
    if (sqlite3_prepare_v2(m->db, sql, -1, &stmt, NULL) != SQLITE_OK) {
        add_error(m, "SQL error: %s", sqlite3_errmsg(m->db));
        return NULL;
    }
    return stmt;
}

/* The PKey of a row found by its tag (EE_EditSets, EE_Edits, EE_Layouts), or -1. */
static int pkey_by_tag(Metafile *m, const char *sql, const char *tag)
{
    int pkey = -1;
    sqlite3_stmt *stmt = prepare(m, sql);
    if (!stmt) return -1;
    sqlite3_bind_text(stmt, 1, tag ? tag : "", -1, SQLITE_TRANSIENT);
    if (sqlite3_step(stmt) == SQLITE_ROW) pkey = sqlite3_column_int(stmt, 0);
    sqlite3_finalize(stmt);
    return pkey;
}

static int editset_pkey(Metafile *m, const char *tag) { return pkey_by_tag(m, "SELECT PKey FROM EE_EditSets WHERE EditSetTag = ?", tag); }
static int edit_pkey(Metafile *m, const char *tag) { return pkey_by_tag(m, "SELECT PKey FROM EE_Edits WHERE EditTag = ?", tag); }
static int layout_pkey(Metafile *m, const char *tag) { return pkey_by_tag(m, "SELECT PKey FROM EE_Layouts WHERE LayoutTag = ?", tag); }

static Option *find_option(Metafile *m, const char *editset_tag, const char *edit_tag, int create)
{
    for (Option *o = m->options; o; o = o->next)
        if (strcmp(o->editset_tag, editset_tag) == 0 && strcmp(o->edit_tag, edit_tag) == 0) return o;
    if (!create) return NULL;
    Option *o = calloc(1, sizeof *o);
    o->editset_tag = strdup(editset_tag);
    o->edit_tag = strdup(edit_tag);
    o->next = m->options;
    m->options = o;
    return o;
}

/* ---- metafile ---------------------------------------------------------------------------- */

int Edit_Initialize(int *metafile_index, const char *file_name, char *err_buffer, int err_length, int *version)
{
    char path[4096];
    sqlite3 *db = NULL;
    const char *problem = NULL;
    clear_errors(&init_errors);
    resolve_path(file_name ? file_name : "", path, sizeof path);
    if (sqlite3_open_v2(path, &db, SQLITE_OPEN_READONLY, NULL) != SQLITE_OK) problem = "cannot be opened";
    else if (sqlite3_exec(db, "SELECT 1 FROM EE_Edits LIMIT 1", NULL, NULL, NULL) != SQLITE_OK) problem = "is not an EDITS metafile";
    if (problem) {
        char msg[1024];
        snprintf(msg, sizeof msg, "Metafile %s %s.", file_name ? file_name : "", problem);
        add_error(&init_errors, "%s", msg);
        if (err_buffer && err_length > 0) snprintf(err_buffer, err_length, "%s", msg);
        sqlite3_close(db);
        *metafile_index = -1;
        return 1;
    }
    int i;
    for (i = 0; i < nfiles && files[i].used; i++) ;
    if (i == nfiles) {
        files = realloc(files, (nfiles + 1) * sizeof *files);
        nfiles++;
    }
    memset(&files[i], 0, sizeof files[i]);
    files[i].used = 1;
    files[i].db = db;
    if (err_buffer && err_length > 0) err_buffer[0] = '\0';
    if (version) *version = 5;
    *metafile_index = i;
    return 0;
}

/* ---- cursors ------------------------------------------------------------------------------- */

static Cursor *find_cursor(Metafile *m, const char *name)
{
    for (Cursor *c = m->cursors; c; c = c->next)
        if (strcmp(c->name, name) == 0) return c;
    return NULL;
}

int Edit_CloseCursor(int index, const char *name)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    for (Cursor **p = &m->cursors; *p; p = &(*p)->next) {
        if (strcmp((*p)->name, name) == 0) {
            Cursor *c = *p;
            *p = c->next;
            sqlite3_finalize(c->stmt);
            free(c->name);
            free(c);
            return 0;
        }
    }
    add_error(m, "Cursor %s is not open.", name);
    return 1;
}

int Edit_OpenCursor(int index, const char *name, const char *sql)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    if (find_cursor(m, name)) Edit_CloseCursor(index, name);
    sqlite3_stmt *stmt = prepare(m, sql);
    if (!stmt) return 1;
    Cursor *c = calloc(1, sizeof *c);
    c->name = strdup(name);
    c->stmt = stmt;
    c->cols = sqlite3_column_count(stmt);
    int rc;
    while ((rc = sqlite3_step(stmt)) == SQLITE_ROW) c->rows++;
    if (rc != SQLITE_DONE) add_error(m, "SQL error: %s", sqlite3_errmsg(m->db));
    sqlite3_reset(stmt);
    c->has_row = sqlite3_step(stmt) == SQLITE_ROW;
    c->next = m->cursors;
    m->cursors = c;
    return m->nerrors ? 1 : 0;
}

int Edit_CursorRowCount(int index, const char *name, int *count)
{
    Metafile *m = begin(index);
    Cursor *c = m ? find_cursor(m, name) : NULL;
    if (!c) { if (m) add_error(m, "Cursor %s is not open.", name); return 1; }
    *count = c->rows;
    return 0;
}

int Edit_CursorColCount(int index, const char *name, int *count)
{
    Metafile *m = begin(index);
    Cursor *c = m ? find_cursor(m, name) : NULL;
    if (!c) { if (m) add_error(m, "Cursor %s is not open.", name); return 1; }
    *count = c->cols;
    return 0;
}

int Edit_CursorNext(int index, const char *name)
{
    Metafile *m = begin(index);
    Cursor *c = m ? find_cursor(m, name) : NULL;
    if (!c) { if (m) add_error(m, "Cursor %s is not open.", name); return 1; }
    if (c->has_row) c->has_row = sqlite3_step(c->stmt) == SQLITE_ROW;
    return 0;
}

/* One callback a column of the current row; past the last row the columns come with empty values. */
int Edit_ReadCursorData(int index, const char *name, void *self, CallbackReadData callback)
{
    Metafile *m = begin(index);
    Cursor *c = m ? find_cursor(m, name) : NULL;
    if (!c) { if (m) add_error(m, "Cursor %s is not open.", name); return 1; }
    for (int i = 0; i < c->cols; i++) {
        const char *type = sqlite3_column_decltype(c->stmt, i);
        callback(self, name, 0, i, sqlite3_column_name(c->stmt, i), type ? type : "TEXT",
                 c->has_row ? text_or_empty(sqlite3_column_text(c->stmt, i)) : "");
    }
    return 0;
}

/* ---- tables -------------------------------------------------------------------------------- */

int Edit_GetTableNames(int index, void *self, CallbackGetTableNames callback)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    sqlite3_stmt *stmt = prepare(m, "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name");
    if (!stmt) return 1;
    while (sqlite3_step(stmt) == SQLITE_ROW) callback(self, (const char *)sqlite3_column_text(stmt, 0));
    sqlite3_finalize(stmt);
    return 0;
}

int Edit_GetTableStructure(int index, const char *table, void *self, CallbackTableStructure callback)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    sqlite3_stmt *stmt = prepare(m, "SELECT cid, name, type, \"notnull\", dflt_value FROM pragma_table_info(?)");
    if (!stmt) return 1;
    sqlite3_bind_text(stmt, 1, table, -1, SQLITE_TRANSIENT);
    int n = 0;
    while (sqlite3_step(stmt) == SQLITE_ROW) {
        n++;
        callback(self, table, sqlite3_column_int(stmt, 0), (const char *)sqlite3_column_text(stmt, 1),
                 text_or_empty(sqlite3_column_text(stmt, 2)), sqlite3_column_int(stmt, 3) ? "NOT NULL" : "NULLABLE",
                 0, text_or_empty(sqlite3_column_text(stmt, 4)), "", "");
    }
    sqlite3_finalize(stmt);
    if (n == 0) { add_error(m, "Table %s not found in the metafile.", table); return 1; }
    return 0;
}

static sqlite3_stmt *table_query(Metafile *m, const char *select, const char *table, const char *where)
{
    char *sql = sqlite3_mprintf("SELECT %s FROM \"%w\"%s%s", select, table, (where && *where) ? " WHERE " : "", (where && *where) ? where : "");
    sqlite3_stmt *stmt = prepare(m, sql);
    sqlite3_free(sql);
    return stmt;
}

int Edit_GetPKeys(int index, const char *table, const char *filter, void *self, CallbackPKeys callback)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    sqlite3_stmt *stmt = table_query(m, "rowid", table, filter);
    if (!stmt) return 1;
    while (sqlite3_step(stmt) == SQLITE_ROW) callback(self, table, sqlite3_column_int(stmt, 0));
    sqlite3_finalize(stmt);
    return 0;
}

int Edit_ReadData(int index, const char *table, int pkey, void *self, CallbackReadData callback)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    sqlite3_stmt *stmt = table_query(m, "*", table, "rowid = ?");
    if (!stmt) return 1;
    sqlite3_bind_int(stmt, 1, pkey);
    if (sqlite3_step(stmt) == SQLITE_ROW) {
        for (int i = 0; i < sqlite3_column_count(stmt); i++) {
            const char *type = sqlite3_column_decltype(stmt, i);
            callback(self, table, pkey, i, sqlite3_column_name(stmt, i), type ? type : "TEXT", text_or_empty(sqlite3_column_text(stmt, i)));
        }
    } else {
        add_error(m, "Row %d not found in %s.", pkey, table);
    }
    sqlite3_finalize(stmt);
    return m->nerrors ? 1 : 0;
}

/* ---- edit sets ----------------------------------------------------------------------------- */

/* Returns the handle of the edit set (its PKey), or -1 when the set or the layout is unknown.
   Options set earlier for the set stay in force. */
int Edit_LoadEditSet(int index, const char *editset_tag, const char *layout_tag)
{
    Metafile *m = begin(index);
    if (!m) return -1;
    int handle = editset_pkey(m, editset_tag);
    if (handle < 0) { add_error(m, "Edit set %s not found in the metafile.", editset_tag); return -1; }
    if (layout_pkey(m, layout_tag) < 0) { add_error(m, "Record layout %s not found in the metafile.", layout_tag); return -1; }
    return handle;
}

int Edit_SetEditOptions(int index, const char *editset_tag, const char *edit_tag, int suppress, int skip_empty, int skip_fail, int no_skip)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    if (editset_pkey(m, editset_tag) < 0) { add_error(m, "Edit set %s not found in the metafile.", editset_tag); return 1; }
    if (edit_pkey(m, edit_tag) < 0) { add_error(m, "Edit %s not found in the metafile.", edit_tag); return 1; }
    Option *o = find_option(m, editset_tag, edit_tag, 1);
    o->suppress = suppress;
    o->skip_empty = skip_empty;
    o->skip_fail = skip_fail;
    o->no_skip = no_skip;
    return 0;
}

int Edit_UpdateRecordByTag(int index, const char *layout_tag, const char *record)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    if (layout_pkey(m, layout_tag) < 0) { add_error(m, "Record layout %s not found in the metafile.", layout_tag); return 1; }
    set_str(&m->layout_tag, layout_tag);
    set_str(&m->record, record);
    return 0;
}

/* The fields an edit reads, placed by a layout. */
typedef struct {
    int pkey, number, order, start, length;
    char name[128], display[128], type[32], value[512];
} Field;

static int edit_fields(Metafile *m, int edit, const char *layout_tag, const char *record, Field *out, int max)
{
    sqlite3_stmt *stmt = prepare(m,
        "SELECT f.PKey, f.FieldNumber, p.FieldOrder, l.StartPos, l.Length, f.FieldName, f.DisplayName, f.DataType "
        "FROM EE_EditFieldsPivot p JOIN EE_Fields f ON p.FieldPKey = f.PKey "
        "LEFT JOIN EE_LayoutFieldsPivot l ON l.FieldPKey = f.PKey AND l.LayoutPKey = (SELECT PKey FROM EE_Layouts WHERE LayoutTag = ?) "
        "WHERE p.EditPKey = ? ORDER BY p.FieldOrder");
    if (!stmt) return 0;
    sqlite3_bind_text(stmt, 1, layout_tag ? layout_tag : "", -1, SQLITE_TRANSIENT);
    sqlite3_bind_int(stmt, 2, edit);
    int n = 0, reclen = record ? (int)strlen(record) : 0;
    while (n < max && sqlite3_step(stmt) == SQLITE_ROW) {
        Field *f = &out[n++];
        memset(f, 0, sizeof *f);
        f->pkey = sqlite3_column_int(stmt, 0);
        f->number = sqlite3_column_int(stmt, 1);
        f->order = sqlite3_column_int(stmt, 2);
        f->start = sqlite3_column_int(stmt, 3);
        f->length = sqlite3_column_int(stmt, 4);
        snprintf(f->name, sizeof f->name, "%s", text_or_empty(sqlite3_column_text(stmt, 5)));
        snprintf(f->display, sizeof f->display, "%s", text_or_empty(sqlite3_column_text(stmt, 6)));
        snprintf(f->type, sizeof f->type, "%s", text_or_empty(sqlite3_column_text(stmt, 7)));
        /* A field beyond the end of the record reads as blanks. */
        for (int i = 0; i < f->length && i < (int)sizeof f->value - 1; i++) {
            int pos = f->start - 1 + i;
            f->value[i] = (pos >= 0 && pos < reclen) ? record[pos] : ' ';
        }
    }
    sqlite3_finalize(stmt);
    return n;
}

static void trimmed(const char *value, char *out, size_t size)
{
    while (*value == ' ') value++;
    snprintf(out, size, "%s", value);
    for (size_t n = strlen(out); n > 0 && out[n - 1] == ' '; n--) out[n - 1] = '\0';
}

static int is_blank(const char *value)
{
    for (; *value; value++) if (*value != ' ') return 0;
    return 1;
}

/* Does one field's value pass the edit's rule? */
static int rule_passes(const char *rule, const char *rule_value, const char *value)
{
    char t[512];
    trimmed(value, t, sizeof t);
    if (strcasecmp(rule, "NOTBLANK") == 0) return t[0] != '\0';
    if (strcasecmp(rule, "PATTERN") == 0) return sqlite3_strglob(rule_value, value) == 0;
    if (strcasecmp(rule, "CODES") == 0) {
        char list[1024], code[512];
        snprintf(list, sizeof list, "%s", rule_value);
        char *save = NULL;
        for (char *c = strtok_r(list, ",", &save); c; c = strtok_r(NULL, ",", &save)) {
            trimmed(c, code, sizeof code);
            if (strcmp(code, t) == 0) return 1;
        }
        return 0;
    }
    return 1;
}

typedef struct {
    int pkey;
    char tag[64], name[256], admin[64], type[32], message[512], rule[32], rule_value[1024];
} EditRow;

static int edits_of_set(Metafile *m, int editset, EditRow **out)
{
    sqlite3_stmt *stmt = prepare(m,
        "SELECT e.PKey, e.EditTag, e.EditName, e.AdminCode, e.ErrorType, e.Message, e.RuleType, e.RuleValue "
        "FROM EE_EditSetEditsPivot s JOIN EE_Edits e ON s.EditPKey = e.PKey WHERE s.EditSetPKey = ? ORDER BY s.EditOrder, e.PKey");
    *out = NULL;
    if (!stmt) return 0;
    sqlite3_bind_int(stmt, 1, editset);
    int n = 0;
    while (sqlite3_step(stmt) == SQLITE_ROW) {
        *out = realloc(*out, (n + 1) * sizeof **out);
        EditRow *e = &(*out)[n++];
        e->pkey = sqlite3_column_int(stmt, 0);
        snprintf(e->tag, sizeof e->tag, "%s", text_or_empty(sqlite3_column_text(stmt, 1)));
        snprintf(e->name, sizeof e->name, "%s", text_or_empty(sqlite3_column_text(stmt, 2)));
        snprintf(e->admin, sizeof e->admin, "%s", text_or_empty(sqlite3_column_text(stmt, 3)));
        snprintf(e->type, sizeof e->type, "%s", text_or_empty(sqlite3_column_text(stmt, 4)));
        snprintf(e->message, sizeof e->message, "%s", text_or_empty(sqlite3_column_text(stmt, 5)));
        snprintf(e->rule, sizeof e->rule, "%s", text_or_empty(sqlite3_column_text(stmt, 6)));
        snprintf(e->rule_value, sizeof e->rule_value, "%s", text_or_empty(sqlite3_column_text(stmt, 7)));
    }
    sqlite3_finalize(stmt);
    return n;
}

#define MAX_FIELDS 64

/* Runs the edit set's edits in order on the record. Bits of execute_option apply to every edit:
   1 skip an edit whose fields are all blank, 2 skip an edit with a field that failed an earlier
   edit, 128 leave warnings out. An edit's own options (Edit_SetEditOptions) add to these;
   no_skip turns the skips off, suppress leaves the edit out. Each failing edit is reported
   through the callback; issues_count is their number. */
int Edit_RunEdits(int index, const char *editset_tag, const char *layout_tag, const char *record, int execute_option,
                  int *issues_count, void *self, CallbackRunEdits callback)
{
    Metafile *m = begin(index);
    if (issues_count) *issues_count = 0;
    if (!m) return 1;
    int editset = editset_pkey(m, editset_tag);
    if (editset < 0) { add_error(m, "Edit set %s not found in the metafile.", editset_tag); return 1; }
    if (layout_pkey(m, layout_tag) < 0) { add_error(m, "Record layout %s not found in the metafile.", layout_tag); return 1; }
    set_str(&m->layout_tag, layout_tag);
    set_str(&m->record, record ? record : "");

    EditRow *edits;
    int nedits = edits_of_set(m, editset, &edits);
    int failed[MAX_FIELDS * 4], nfailed = 0;
    Field fields[MAX_FIELDS];
    for (int e = 0; e < nedits; e++) {
        Option *o = find_option(m, editset_tag, edits[e].tag, 0);
        if (o && o->suppress) continue;
        int no_skip = o && o->no_skip;
        int skip_empty = !no_skip && ((execute_option & 1) || (o && o->skip_empty));
        int skip_fail = !no_skip && ((execute_option & 2) || (o && o->skip_fail));
        int nf = edit_fields(m, edits[e].pkey, layout_tag, m->record, fields, MAX_FIELDS);
        int all_blank = 1, earlier_failed = 0, passes = 1;
        for (int f = 0; f < nf; f++) {
            if (!is_blank(fields[f].value)) all_blank = 0;
            for (int k = 0; k < nfailed; k++) if (failed[k] == fields[f].pkey) earlier_failed = 1;
            if (!rule_passes(edits[e].rule, edits[e].rule_value, fields[f].value)) passes = 0;
        }
        if ((skip_empty && all_blank) || (skip_fail && earlier_failed) || passes) continue;
        if ((execute_option & 128) && strcasecmp(edits[e].type, "Warning") == 0) continue;
        for (int f = 0; f < nf && nfailed < (int)(sizeof failed / sizeof failed[0]); f++) failed[nfailed++] = fields[f].pkey;
        if (issues_count) (*issues_count)++;
        if (callback) callback(self, edits[e].tag, edits[e].name, edits[e].admin, edits[e].type, edits[e].message);
    }
    free(edits);
    return m->nerrors ? 1 : 0;
}

/* The fields of an edit with their values in the current record. */
int Edit_GetEditDetails(int index, const char *edit_tag, void *self, CallbackDisplayDataRecord callback)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    int edit = edit_pkey(m, edit_tag);
    if (edit < 0) { add_error(m, "Edit %s not found in the metafile.", edit_tag); return 1; }
    Field fields[MAX_FIELDS];
    int nf = edit_fields(m, edit, m->layout_tag, m->record, fields, MAX_FIELDS);
    for (int f = 0; f < nf; f++)
        callback(self, fields[f].pkey, fields[f].start, fields[f].number, fields[f].order, fields[f].name,
                 fields[f].display, fields[f].length, fields[f].type, fields[f].value);
    return 0;
}

/* Runs one edit on the record step by step: the fields it reads, the rule as its one line, each
   field's value, and the result when it fails. */
int Edit_DebugEdit(int index, const char *edit_tag, const char *layout_tag, const char *record, void *self,
                   CallbackDebugFunction debug, CallbackDebugVarsFunction vars, CallbackDebugFieldsFunction fields_cb,
                   CallbackRunEdits results)
{
    Metafile *m = begin(index);
    if (!m) return 1;
    int edit = edit_pkey(m, edit_tag);
    if (edit < 0) { add_error(m, "Edit %s not found in the metafile.", edit_tag); return 1; }
    if (layout_pkey(m, layout_tag) < 0) { add_error(m, "Record layout %s not found in the metafile.", layout_tag); return 1; }
    sqlite3_stmt *stmt = prepare(m, "SELECT EditName, AdminCode, ErrorType, Message, RuleType, RuleValue FROM EE_Edits WHERE PKey = ?");
    if (!stmt) return 1;
    sqlite3_bind_int(stmt, 1, edit);
    sqlite3_step(stmt);
    char name[256], admin[64], type[32], message[512], rule[32], rule_value[1024], line[1400];
    snprintf(name, sizeof name, "%s", text_or_empty(sqlite3_column_text(stmt, 0)));
    snprintf(admin, sizeof admin, "%s", text_or_empty(sqlite3_column_text(stmt, 1)));
    snprintf(type, sizeof type, "%s", text_or_empty(sqlite3_column_text(stmt, 2)));
    snprintf(message, sizeof message, "%s", text_or_empty(sqlite3_column_text(stmt, 3)));
    snprintf(rule, sizeof rule, "%s", text_or_empty(sqlite3_column_text(stmt, 4)));
    snprintf(rule_value, sizeof rule_value, "%s", text_or_empty(sqlite3_column_text(stmt, 5)));
    sqlite3_finalize(stmt);

    Field fields[MAX_FIELDS];
    int nf = edit_fields(m, edit, layout_tag, record ? record : "", fields, MAX_FIELDS), passes = 1;
    snprintf(line, sizeof line, "%s %s", rule, rule_value);
    if (debug) debug(self, 1, 1, line);
    for (int f = 0; f < nf; f++) {
        if (fields_cb) fields_cb(self, fields[f].name);
        if (vars) vars(self, 1, f, fields[f].name, fields[f].value, 1);
        if (!rule_passes(rule, rule_value, fields[f].value)) passes = 0;
    }
    if (!passes && results) results(self, edit_tag, name, admin, type, message);
    return 0;
}

/* ---- engine errors ------------------------------------------------------------------------- */

/* Returns the number of errors (so non-zero when there are any) and stores it in count. */
int Edit_GetEngineErrorsCount(int index, int *count)
{
    Metafile *m = err_slot(index);
    if (count) *count = m->nerrors;
    return m->nerrors;
}

int Edit_GetEngineErrors(int index, char *buffer, int length)
{
    Metafile *m = err_slot(index);
    if (!buffer || length <= 0) return 1;
    buffer[0] = '\0';
    for (int i = 0; i < m->nerrors; i++) {
        size_t used = strlen(buffer);
        snprintf(buffer + used, length - used, "%s%s", i ? "\n" : "", m->errors[i]);
    }
    return 0;
}
