/*
 * Stand-in for the ODBC "Microsoft Text Driver (*.txt; *.csv)" that LORVAVEX.EVRERA's CLS_Excel.GetCSVFileData,
 * GetCSVFileData69 and GetCSVFileData69Local open under unixODBC: a driver library (libtextodbc.so) for the
 * driver manager, with only what they use: SQLDriverConnect with Dbq=<folder>, then "select * from [<file>]"
 * read through a result set (SQLNumResultCols, SQLDescribeCol, SQLColAttribute, SQLFetch, SQLGetData).
 * The file is read as the schema.ini of its folder says, in the section named after the file:
 * ColNameHeader (True/False; False names the columns F1, F2, ...), Format=CSVDelimited (comma, "" quoting),
 * MaxScanRows (rows sampled to guess the type of a column not declared: integer, double or text) and
 * Col<n>="<name>" <type> (Text gives text; other types are guessed). CharacterSet is not converted: bytes are
 * passed on as UTF-8.
 */
#define _GNU_SOURCE
#include <sql.h>
#include <sqlext.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

#define MAXCOLS 256

typedef struct { char state[6]; char msg[512]; } diag_t;
typedef struct { int dummy; diag_t d; } env_t;
typedef struct { diag_t d; char dir[1024]; } dbc_t;
typedef struct {
    diag_t d; dbc_t *dbc; char sql[2048];
    int ncols, nrows, row; char *names[MAXCOLS]; SQLSMALLINT types[MAXCOLS];
    char ***cells; int *ncells; long offset;
} stmt_t;

static SQLRETURN fail(diag_t *d, const char *state, const char *msg) {
    strncpy(d->state, state, 5); d->state[5] = 0; snprintf(d->msg, sizeof d->msg, "[TextOdbc] %s", msg); return SQL_ERROR;
}

static void put_str(const char *s, SQLCHAR *buf, SQLINTEGER max, void *len, int small) {
    size_t n = strlen(s);
    if (buf && max > 0) { size_t k = n < (size_t)max - 1 ? n : (size_t)max - 1; memcpy(buf, s, k); buf[k] = 0; }
    if (len) { if (small) *(SQLSMALLINT *)len = (SQLSMALLINT)n; else *(SQLINTEGER *)len = (SQLINTEGER)n; }
}

/* ---- handles ---- */
SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out) {
    switch (type) {
    case SQL_HANDLE_ENV: *out = calloc(1, sizeof(env_t)); return SQL_SUCCESS;
    case SQL_HANDLE_DBC: *out = calloc(1, sizeof(dbc_t)); return SQL_SUCCESS;
    case SQL_HANDLE_STMT: { stmt_t *s = calloc(1, sizeof(stmt_t)); s->dbc = in; *out = s; return SQL_SUCCESS; }
    default: return SQL_ERROR;
    }
}

static void close_cursor(stmt_t *s) {
    for (int r = 0; r < s->nrows; r++) { for (int c = 0; c < s->ncells[r]; c++) free(s->cells[r][c]); free(s->cells[r]); }
    for (int c = 0; c < s->ncols; c++) free(s->names[c]);
    free(s->cells); free(s->ncells); s->cells = NULL; s->ncells = NULL; s->ncols = s->nrows = 0; s->row = -1;
}

SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h) {
    if (type == SQL_HANDLE_STMT) close_cursor(h);
    free(h); return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT h, SQLUSMALLINT option) {
    if (option == SQL_CLOSE) close_cursor(h);
    else if (option == SQL_DROP) return SQLFreeHandle(SQL_HANDLE_STMT, h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLCloseCursor(SQLHSTMT h) { close_cursor(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER m, SQLINTEGER *l) { if (v) *(SQLINTEGER *)v = SQL_OV_ODBC3; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetConnectAttr(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER m, SQLINTEGER *l) { if (v) *(SQLUINTEGER *)v = 0; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLSetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetStmtAttr(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER m, SQLINTEGER *l) {
    /* Descriptors are not kept: the handle itself stands for them, other attributes read as 0. */
    if (v) { if (a == SQL_ATTR_APP_ROW_DESC || a == SQL_ATTR_APP_PARAM_DESC || a == SQL_ATTR_IMP_ROW_DESC || a == SQL_ATTR_IMP_PARAM_DESC) *(SQLHANDLE *)v = h; else *(SQLULEN *)v = 0; }
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLEndTran(SQLSMALLINT t, SQLHANDLE h, SQLSMALLINT c) { return SQL_SUCCESS; }
SQLRETURN SQL_API SQLCancel(SQLHSTMT h) { return SQL_SUCCESS; }

/* ---- connection ---- */
SQLRETURN SQL_API SQLDriverConnect(SQLHDBC h, SQLHWND w, SQLCHAR *in, SQLSMALLINT inlen, SQLCHAR *out, SQLSMALLINT outmax, SQLSMALLINT *outlen, SQLUSMALLINT completion) {
    dbc_t *c = h;
    char cs[2048]; size_t n = inlen == SQL_NTS ? strlen((char *)in) : (size_t)inlen;
    if (n >= sizeof cs) n = sizeof cs - 1;
    memcpy(cs, in, n); cs[n] = 0;
    for (char *p = strtok(cs, ";"); p; p = strtok(NULL, ";")) {
        while (*p == ' ') p++;
        if (strncasecmp(p, "Dbq=", 4) == 0 || strncasecmp(p, "DefaultDir=", 11) == 0) snprintf(c->dir, sizeof c->dir, "%s", strchr(p, '=') + 1);
    }
    if (!c->dir[0]) return fail(&c->d, "08001", "Dbq (the folder of the text files) is missing.");
    memcpy(cs, in, n); cs[n] = 0;
    put_str(cs, out, outmax, outlen, 1);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) { return SQL_SUCCESS; }

SQLRETURN SQL_API SQLGetInfo(SQLHDBC h, SQLUSMALLINT type, SQLPOINTER v, SQLSMALLINT max, SQLSMALLINT *len) {
    const char *s = NULL;
    switch (type) {
    case SQL_DRIVER_ODBC_VER: s = "03.00"; break;
    case SQL_DBMS_NAME: s = "TEXT"; break;
    case SQL_DBMS_VER: s = "01.00.0000"; break;
    case SQL_DRIVER_NAME: s = "libtextodbc.so"; break;
    case SQL_DRIVER_VER: s = "01.00.0000"; break;
    case SQL_IDENTIFIER_QUOTE_CHAR: s = "`"; break;
    case SQL_CATALOG_NAME_SEPARATOR: s = "."; break;
    case SQL_SEARCH_PATTERN_ESCAPE: s = "\\"; break;
    }
    if (s) { put_str(s, v, max, len, 1); return SQL_SUCCESS; }
    if (v) *(SQLUINTEGER *)v = 0;
    if (len) *len = sizeof(SQLUINTEGER);
    return SQL_SUCCESS;
}

/* ---- reading the file ---- */
static char *trim(char *s) {
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Splits one CSV line into fields (quotes with "" inside); returns the count. */
static int split_csv(const char *line, char **fields) {
    int n = 0; const char *p = line;
    for (;;) {
        char *f = malloc(strlen(p) + 1), *o = f;
        if (*p == '"') {
            p++;
            while (*p) { if (*p == '"') { if (p[1] == '"') { *o++ = '"'; p += 2; continue; } p++; break; } *o++ = *p++; }
            while (*p && *p != ',') p++;
        } else while (*p && *p != ',') *o++ = *p++;
        *o = 0;
        if (n < MAXCOLS) fields[n++] = f; else free(f);
        if (*p != ',') break;
        p++;
    }
    return n;
}

static int is_int(const char *s) { if (*s == '-' || *s == '+') s++; if (!*s) return 0; for (; *s; s++) if (!isdigit((unsigned char)*s)) return 0; return 1; }
static int is_num(const char *s) { char *e; if (!*s) return 0; strtod(s, &e); return *e == 0; }

static SQLRETURN load(stmt_t *s, const char *file) {
    char path[2048], line[65536], section[600];
    int header = 1, maxscan = 25; char declared[MAXCOLS] = {0}, *declnames[MAXCOLS] = {0};
    snprintf(path, sizeof path, "%s/schema.ini", s->dbc->dir);
    snprintf(section, sizeof section, "[%s]", file);
    FILE *f = fopen(path, "r");
    if (f) {
        int in = 0;
        while (fgets(line, sizeof line, f)) {
            char *l = trim(line);
            if (*l == '[') { in = strcasecmp(l, section) == 0; continue; }
            char *eq = strchr(l, '=');
            if (!in || !eq) continue;
            *eq = 0; char *key = trim(l), *val = trim(eq + 1);
            if (strcasecmp(key, "ColNameHeader") == 0) header = strcasecmp(val, "True") == 0;
            else if (strcasecmp(key, "MaxScanRows") == 0) maxscan = atoi(val);
            else if (strncasecmp(key, "Col", 3) == 0 && isdigit((unsigned char)key[3])) {
                int i = atoi(key + 3) - 1;
                if (i < 0 || i >= MAXCOLS) continue;
                char *name = val, *type = "";
                if (*val == '"') { name = val + 1; char *q = strchr(name, '"'); if (q) { *q = 0; type = trim(q + 1); } }
                else { char *sp = strchr(val, ' '); if (sp) { *sp = 0; type = trim(sp + 1); } }
                free(declnames[i]); declnames[i] = strdup(name);
                declared[i] = strncasecmp(type, "Text", 4) == 0 || strncasecmp(type, "Char", 4) == 0 ? 't' : '?';
            }
        }
        fclose(f);
    }
    snprintf(path, sizeof path, "%s/%s", s->dbc->dir, file);
    f = fopen(path, "r");
    if (!f) { for (int i = 0; i < MAXCOLS; i++) free(declnames[i]); return fail(&s->d, "42S02", "The text file does not exist."); }
    int cap = 16; s->cells = malloc(cap * sizeof(char **)); s->ncells = malloc(cap * sizeof(int));
    char *first[MAXCOLS]; int nfirst = 0, isfirst = 1;
    while (fgets(line, sizeof line, f)) {
        size_t n = strlen(line);
        while (n && (line[n - 1] == '\n' || line[n - 1] == '\r')) line[--n] = 0;
        if (!n) continue;
        char *fields[MAXCOLS]; int nf = split_csv(line, fields);
        if (isfirst && header) { memcpy(first, fields, nf * sizeof(char *)); nfirst = nf; isfirst = 0; if (nf > s->ncols) s->ncols = nf; continue; }
        isfirst = 0;
        if (s->nrows == cap) { cap *= 2; s->cells = realloc(s->cells, cap * sizeof(char **)); s->ncells = realloc(s->ncells, cap * sizeof(int)); }
        s->cells[s->nrows] = malloc(nf * sizeof(char *)); memcpy(s->cells[s->nrows], fields, nf * sizeof(char *));
        s->ncells[s->nrows++] = nf;
        if (nf > s->ncols) s->ncols = nf;
    }
    fclose(f);
    for (int c = 0; c < s->ncols; c++) {
        char name[32]; snprintf(name, sizeof name, "F%d", c + 1);
        s->names[c] = strdup(declnames[c] ? declnames[c] : c < nfirst ? first[c] : name);
        SQLSMALLINT t = SQL_INTEGER; int seen = 0;
        if (declared[c] == 't') t = SQL_VARCHAR;
        else for (int r = 0; r < s->nrows && r < maxscan; r++) {
            if (c >= s->ncells[r] || !s->cells[r][c][0]) continue;
            seen = 1;
            if (!is_int(s->cells[r][c])) t = is_num(s->cells[r][c]) && t != SQL_VARCHAR ? SQL_DOUBLE : SQL_VARCHAR;
        }
        s->types[c] = declared[c] == 't' || seen ? t : SQL_VARCHAR;
    }
    for (int i = 0; i < nfirst; i++) free(first[i]);
    for (int i = 0; i < MAXCOLS; i++) free(declnames[i]);
    s->row = -1;
    return SQL_SUCCESS;
}

/* ---- statements ---- */
SQLRETURN SQL_API SQLPrepare(SQLHSTMT h, SQLCHAR *text, SQLINTEGER len) {
    stmt_t *s = h; size_t n = len == SQL_NTS ? strlen((char *)text) : (size_t)len;
    if (n >= sizeof s->sql) n = sizeof s->sql - 1;
    memcpy(s->sql, text, n); s->sql[n] = 0; return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLExecute(SQLHSTMT h) {
    stmt_t *s = h; char file[1024];
    close_cursor(s);
    /* Only "select * from [file]" (or a bare or `quoted` name) is understood. */
    const char *p = s->sql; while (isspace((unsigned char)*p)) p++;
    if (strncasecmp(p, "select", 6) != 0) return fail(&s->d, "42000", "Only SELECT * FROM [file] is supported.");
    const char *from = strcasestr(p, " from ");
    if (!from) return fail(&s->d, "42000", "Only SELECT * FROM [file] is supported.");
    from = from + 6; while (isspace((unsigned char)*from)) from++;
    char close = *from == '[' ? ']' : *from == '`' ? '`' : *from == '"' ? '"' : ' ';
    if (close != ' ') from++;
    size_t k = 0; while (from[k] && from[k] != close && k < sizeof file - 1) { file[k] = from[k]; k++; }
    file[k] = 0;
    char *t = trim(file);
    return load(s, t);
}

SQLRETURN SQL_API SQLExecDirect(SQLHSTMT h, SQLCHAR *text, SQLINTEGER len) { SQLPrepare(h, text, len); return SQLExecute(h); }
SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT h, SQLSMALLINT *n) { *n = (SQLSMALLINT)((stmt_t *)h)->ncols; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLRowCount(SQLHSTMT h, SQLLEN *n) { *n = -1; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLMoreResults(SQLHSTMT h) { return SQL_NO_DATA; }
SQLRETURN SQL_API SQLNumParams(SQLHSTMT h, SQLSMALLINT *n) { *n = 0; return SQL_SUCCESS; }

static SQLULEN col_size(SQLSMALLINT t) { return t == SQL_INTEGER ? 10 : t == SQL_DOUBLE ? 15 : 255; }

SQLRETURN SQL_API SQLDescribeCol(SQLHSTMT h, SQLUSMALLINT col, SQLCHAR *name, SQLSMALLINT max, SQLSMALLINT *len, SQLSMALLINT *type, SQLULEN *size, SQLSMALLINT *digits, SQLSMALLINT *nullable) {
    stmt_t *s = h;
    if (col < 1 || col > s->ncols) return fail(&s->d, "07009", "Invalid column number.");
    put_str(s->names[col - 1], name, max, len, 1);
    if (type) *type = s->types[col - 1];
    if (size) *size = col_size(s->types[col - 1]);
    if (digits) *digits = 0;
    if (nullable) *nullable = SQL_NULLABLE;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLColAttribute(SQLHSTMT h, SQLUSMALLINT col, SQLUSMALLINT field, SQLPOINTER cbuf, SQLSMALLINT max, SQLSMALLINT *len, SQLLEN *num) {
    stmt_t *s = h;
    if (col < 1 || col > s->ncols) return fail(&s->d, "07009", "Invalid column number.");
    SQLSMALLINT t = s->types[col - 1];
    const char *str = NULL; SQLLEN v = 0;
    switch (field) {
    case SQL_DESC_NAME: case SQL_DESC_LABEL: case SQL_DESC_BASE_COLUMN_NAME: case SQL_COLUMN_NAME: str = s->names[col - 1]; break;
    case SQL_DESC_TYPE_NAME: str = t == SQL_INTEGER ? "Integer" : t == SQL_DOUBLE ? "Double" : "Char"; break;
    case SQL_DESC_TABLE_NAME: case SQL_DESC_BASE_TABLE_NAME: case SQL_DESC_SCHEMA_NAME: case SQL_DESC_CATALOG_NAME:
    case SQL_DESC_LITERAL_PREFIX: case SQL_DESC_LITERAL_SUFFIX: case SQL_DESC_LOCAL_TYPE_NAME: str = ""; break;
    case SQL_DESC_TYPE: case SQL_DESC_CONCISE_TYPE: v = t; break;
    case SQL_DESC_LENGTH: case SQL_DESC_PRECISION: case SQL_DESC_DISPLAY_SIZE: case SQL_COLUMN_LENGTH: case SQL_COLUMN_PRECISION: v = (SQLLEN)col_size(t); break;
    case SQL_DESC_OCTET_LENGTH: v = t == SQL_INTEGER ? 4 : t == SQL_DOUBLE ? 8 : 255; break;
    case SQL_DESC_NULLABLE: case SQL_COLUMN_NULLABLE: v = SQL_NULLABLE; break;
    case SQL_DESC_SEARCHABLE: v = SQL_PRED_SEARCHABLE; break;
    case SQL_DESC_UPDATABLE: v = SQL_ATTR_READONLY; break;
    case SQL_DESC_COUNT: v = s->ncols; break;
    default: v = 0;
    }
    if (str) put_str(str, cbuf, max, len, 1);
    else if (num) *num = v;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT h) {
    stmt_t *s = h;
    if (!s->cells || s->row + 1 >= s->nrows) return SQL_NO_DATA;
    s->row++; s->offset = -1; return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetData(SQLHSTMT h, SQLUSMALLINT col, SQLSMALLINT ctype, SQLPOINTER buf, SQLLEN max, SQLLEN *ind) {
    stmt_t *s = h; static SQLUSMALLINT lastcol;
    if (s->row < 0 || s->row >= s->nrows) return fail(&s->d, "24000", "No row fetched.");
    if (col < 1 || col > s->ncols) return fail(&s->d, "07009", "Invalid column number.");
    const char *v = col <= s->ncells[s->row] ? s->cells[s->row][col - 1] : "";
    if (!*v) { if (ind) *ind = SQL_NULL_DATA; return SQL_SUCCESS; }
    if (ctype == SQL_C_DEFAULT) ctype = s->types[col - 1] == SQL_INTEGER ? SQL_C_SLONG : s->types[col - 1] == SQL_DOUBLE ? SQL_C_DOUBLE : SQL_C_CHAR;
    switch (ctype) {
    case SQL_C_SLONG: case SQL_C_LONG: case SQL_C_ULONG: *(SQLINTEGER *)buf = (SQLINTEGER)strtol(v, NULL, 10); if (ind) *ind = 4; return SQL_SUCCESS;
    case SQL_C_SSHORT: case SQL_C_SHORT: *(SQLSMALLINT *)buf = (SQLSMALLINT)strtol(v, NULL, 10); if (ind) *ind = 2; return SQL_SUCCESS;
    case SQL_C_SBIGINT: case SQL_C_UBIGINT: *(long long *)buf = strtoll(v, NULL, 10); if (ind) *ind = 8; return SQL_SUCCESS;
    case SQL_C_DOUBLE: *(double *)buf = strtod(v, NULL); if (ind) *ind = 8; return SQL_SUCCESS;
    case SQL_C_FLOAT: *(float *)buf = (float)strtod(v, NULL); if (ind) *ind = 4; return SQL_SUCCESS;
    case SQL_C_CHAR: case SQL_C_BINARY: case SQL_C_WCHAR: {
        /* Long values come in pieces: each call goes on where the last stopped. */
        int wide = ctype == SQL_C_WCHAR; size_t total = strlen(v);
        SQLWCHAR wbuf[65536]; size_t wn = 0;
        if (wide) {
            const unsigned char *p = (const unsigned char *)v;
            while (*p && wn < 65535) {
                unsigned cp = *p++;
                if (cp >= 0xC0 && (*p & 0xC0) == 0x80) {
                    int extra = cp >= 0xF0 ? 3 : cp >= 0xE0 ? 2 : 1; cp &= 0x3F >> extra;
                    while (extra-- && (*p & 0xC0) == 0x80) cp = (cp << 6) | (*p++ & 0x3F);
                }
                if (cp > 0xFFFF) { cp -= 0x10000; wbuf[wn++] = 0xD800 + (cp >> 10); cp = 0xDC00 + (cp & 0x3FF); }
                wbuf[wn++] = (SQLWCHAR)cp;
            }
            total = wn * sizeof(SQLWCHAR);
        }
        if (s->offset < 0 || lastcol != col) s->offset = 0;
        lastcol = col;
        if ((size_t)s->offset >= total && s->offset > 0) return SQL_NO_DATA;
        size_t left = total - s->offset, term = ctype == SQL_C_BINARY ? 0 : wide ? sizeof(SQLWCHAR) : 1;
        size_t room = max > (SQLLEN)term ? (size_t)max - term : 0, k = left < room ? left : room;
        if (wide) k -= k % sizeof(SQLWCHAR);
        if (buf) { memcpy(buf, (const char *)(wide ? (void *)wbuf : (void *)v) + s->offset, k); if (term && max >= (SQLLEN)term) memset((char *)buf + k, 0, term); }
        if (ind) *ind = (SQLLEN)left;
        s->offset += k;
        if (k < left) { strcpy(s->d.state, "01004"); strcpy(s->d.msg, "[TextOdbc] String data, right truncated"); return SQL_SUCCESS_WITH_INFO; }
        return SQL_SUCCESS;
    }
    default: return fail(&s->d, "HY003", "Unsupported C type.");
    }
}

/* ---- diagnostics ---- */
SQLRETURN SQL_API SQLGetDiagRec(SQLSMALLINT type, SQLHANDLE h, SQLSMALLINT rec, SQLCHAR *state, SQLINTEGER *native, SQLCHAR *msg, SQLSMALLINT max, SQLSMALLINT *len) {
    diag_t *d = type == SQL_HANDLE_ENV ? &((env_t *)h)->d : type == SQL_HANDLE_DBC ? &((dbc_t *)h)->d : type == SQL_HANDLE_STMT ? &((stmt_t *)h)->d : NULL;
    if (!d || rec != 1 || !d->state[0]) return SQL_NO_DATA;
    if (state) memcpy(state, d->state, 6);
    if (native) *native = 0;
    put_str(d->msg, msg, max, len, 1);
    d->state[0] = 0;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetDiagField(SQLSMALLINT type, SQLHANDLE h, SQLSMALLINT rec, SQLSMALLINT id, SQLPOINTER info, SQLSMALLINT max, SQLSMALLINT *len) { return SQL_NO_DATA; }
