/*
 * STAND-IN for the access panels' native SDK library plcommpro (used by C3/src/Plcommpro.vb).
 * It is not the vendor's library: it keeps, in this process, the panels it plays and answers the
 * calls C3 makes over their state. Built by C3/src/C3.vbproj into libplcommpro.so beside C3.dll,
 * which Mono loads for the name "plcommpro.dll".
 *
 * - A panel lives at a local address (loopback or an address of this machine) and a port: Connect
 *   to another port opens another panel, Connect to any other address fails (error -2). A panel's
 *   MAC is 02:00:00:00:PH:PL (its port in hex), its serial number STANDIN<port>.
 * - Device parameters: LockCount=4 (read-only, as the counts and FirmVer), IPAddress, NetMask,
 *   GATEIPAddress, ComPwd, DateTime (the packed date of C3Utils.Date2Int; the clock then runs),
 *   DoorNDrivertime and the other DoorN... parameters.
 * - Tables user, userauthorize, timezone, transaction; transactions are seeded from
 *   transaction.txt (beside this file; Time_second may be written as "YYYY-MM-DD HH:MM:SS").
 *   Filters and deletions are "Field=value" conditions (tab or comma separated, a line each for
 *   deletions, "*" for all rows); a field names a column.
 * - Errors are negative return values, the last one per thread is kept for PullLastError.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <pthread.h>
#include <arpa/inet.h>
#include <ifaddrs.h>
#include <netinet/in.h>

#ifndef TRANSACTION_FILE
#define TRANSACTION_FILE "transaction.txt"
#endif

#define MAXCOL 32
#define MAXPAR 128

typedef struct { char *v[MAXCOL]; } row_t;
typedef struct {
    const char *name, *spec, *key;       /* spec: columns "Name" or "Name=default"; key: columns */
    int ncol; char col[MAXCOL][32]; char def[MAXCOL][16];
    row_t *rows; int nrow, cap;
} table_t;
typedef struct { char name[32]; char value[64]; int readonly; } param_t;
typedef struct panel {
    int port; char mac[18]; long clock_offset;
    param_t par[MAXPAR]; int npar;
    table_t tab[4];
    struct panel *next;
} panel_t;
typedef struct conn { panel_t *panel; struct conn *next; } conn_t;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static panel_t *panels;
static conn_t *conns;
static __thread int last_error;

static const char *table_specs[4][3] = {
    {"user", "CardNo,Pin,Password,Group=0,StartTime=0,EndTime=0", "Pin"},
    {"userauthorize", "Pin,AuthorizeTimezoneId,AuthorizeDoorId", "Pin,AuthorizeTimezoneId,AuthorizeDoorId"},
    {"timezone", "TimezoneId,SunTime1=0,SunTime2=0,SunTime3=0,MonTime1=0,MonTime2=0,MonTime3=0,"
                 "TueTime1=0,TueTime2=0,TueTime3=0,WedTime1=0,WedTime2=0,WedTime3=0,ThuTime1=0,ThuTime2=0,"
                 "ThuTime3=0,FriTime1=0,FriTime2=0,FriTime3=0,SatTime1=0,SatTime2=0,SatTime3=0", "TimezoneId"},
    {"transaction", "Cardno,Pin,Verified=0,DoorID,EventType,InOutState,Time_second", ""},
};

/* "r:" marks a read-only parameter. DoorN parameters are added for doors 1 to 4. */
static const char *param_specs[] = {
    "r:LockCount=4", "r:ReaderCount=4", "r:AuxInCount=4", "r:AuxOutCount=4", "ComPwd=",
    "r:FirmVer=Ver 1.0 stand-in", "IPAddress=", "GATEIPAddress=0.0.0.0", "NetMask=255.255.255.0",
    "AntiPassback=0", "InterLock=0", "WatchDog=0", "Door4ToDoor2=0", "BackupTime=1", "InBIOTowWay=0", NULL};
static const char *door_specs[] = {
    "ForcePassWord=", "SupperPassWord=", "CloseAndLock=0", "SensorType=0", "Drivertime=5",
    "Detectortime=15", "VerifyType=6", "MultiCardOpenDoor=0", "FirstCardOpenDoor=0", "ValidTZ=1",
    "KeepOpenTimeZone=0", "Intertime=0", "ReaderType=0", "r:CancelKeepOpenDay=0", NULL};

static int fail(int code) { last_error = code; return code; }

/* ---- packed dates: seconds since 2000 on a calendar of 31-day months ---- */

static long pack_tm(const struct tm *t)
{
    return ((long)(t->tm_year + 1900 - 2000) * 12 * 31 + t->tm_mon * 31 + (t->tm_mday - 1)) * 86400L
           + t->tm_hour * 3600 + t->tm_min * 60 + t->tm_sec;
}

static time_t unpack(long v)
{
    struct tm t = {0};
    t.tm_sec = v % 60; t.tm_min = (v / 60) % 60; t.tm_hour = (v / 3600) % 24;
    t.tm_mday = (v / 86400) % 31 + 1; t.tm_mon = (v / 2678400) % 12; t.tm_year = v / 32140800 + 100;
    return timegm(&t);
}

/* ---- tables ---- */

static int column(table_t *t, const char *name)
{
    for (int i = 0; i < t->ncol; i++)
        if (!strcasecmp(t->col[i], name)) return i;
    return -1;
}

static void table_init(table_t *t, const char *name, const char *spec, const char *key)
{
    char buf[1024], *save, *tok;
    memset(t, 0, sizeof *t);
    t->name = name; t->spec = spec; t->key = key;
    snprintf(buf, sizeof buf, "%s", spec);
    for (tok = strtok_r(buf, ",", &save); tok && t->ncol < MAXCOL; tok = strtok_r(NULL, ",", &save)) {
        char *eq = strchr(tok, '=');
        if (eq) { *eq = 0; snprintf(t->def[t->ncol], 16, "%s", eq + 1); }
        snprintf(t->col[t->ncol++], 32, "%s", tok);
    }
}

static row_t *row_add(table_t *t)
{
    if (t->nrow == t->cap) {
        t->cap = t->cap ? t->cap * 2 : 16;
        t->rows = realloc(t->rows, t->cap * sizeof(row_t));
    }
    row_t *r = &t->rows[t->nrow++];
    for (int i = 0; i < t->ncol; i++) r->v[i] = strdup(t->def[i]);
    return r;
}

static void row_set(row_t *r, int c, const char *value) { free(r->v[c]); r->v[c] = strdup(value); }

static void row_delete(table_t *t, int i)
{
    for (int c = 0; c < t->ncol; c++) free(t->rows[i].v[c]);
    t->rows[i] = t->rows[--t->nrow];
}

/* Parses "Field=value" pairs split by any of seps into column indexes and values. */
typedef struct { int n; int col[MAXCOL]; char val[MAXCOL][64]; } cond_t;

static int parse_pairs(table_t *t, const char *text, const char *seps, cond_t *c)
{
    char buf[4096], *save, *tok;
    c->n = 0;
    snprintf(buf, sizeof buf, "%s", text);
    for (tok = strtok_r(buf, seps, &save); tok; tok = strtok_r(NULL, seps, &save)) {
        char *eq = strchr(tok, '=');
        if (!eq) { if (!strcmp(tok, "*")) continue; return -101; }
        *eq = 0;
        int col = column(t, tok);
        if (col < 0) return -101;
        if (c->n == MAXCOL) return -102;
        c->col[c->n] = col;
        snprintf(c->val[c->n++], 64, "%s", eq + 1);
    }
    return 0;
}

static int matches(row_t *r, const cond_t *c)
{
    for (int i = 0; i < c->n; i++)
        if (strcmp(r->v[c->col[i]], c->val[i])) return 0;
    return 1;
}

static void seed_transactions(table_t *t)
{
    FILE *f = fopen(TRANSACTION_FILE, "r");
    char line[1024], *save, *tok;
    int map[MAXCOL], n = 0;
    if (!f) return;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (!line[0] || line[0] == '#') continue;
        if (!n) {                                   /* header: the column names */
            for (tok = strtok_r(line, ",", &save); tok && n < MAXCOL; tok = strtok_r(NULL, ",", &save))
                map[n++] = column(t, tok);
            continue;
        }
        row_t *r = row_add(t);
        int i = 0;
        for (tok = strtok_r(line, ",", &save); tok && i < n; tok = strtok_r(NULL, ",", &save), i++) {
            struct tm tm = {0};
            char packed[24];
            if (map[i] < 0) continue;
            if (strchr(tok, '-') && sscanf(tok, "%d-%d-%d %d:%d:%d", &tm.tm_year, &tm.tm_mon, &tm.tm_mday,
                                           &tm.tm_hour, &tm.tm_min, &tm.tm_sec) == 6) {
                tm.tm_year -= 1900; tm.tm_mon -= 1;
                snprintf(packed, sizeof packed, "%ld", pack_tm(&tm));
                tok = packed;
            }
            row_set(r, map[i], tok);
        }
    }
    fclose(f);
}

/* ---- panels ---- */

static param_t *param(panel_t *p, const char *name)
{
    for (int i = 0; i < p->npar; i++)
        if (!strcmp(p->par[i].name, name)) return &p->par[i];
    return NULL;
}

static void param_add(panel_t *p, const char *spec, const char *prefix)
{
    param_t *q = &p->par[p->npar++];
    q->readonly = !strncmp(spec, "r:", 2);
    if (q->readonly) spec += 2;
    const char *eq = strchr(spec, '=');
    snprintf(q->name, sizeof q->name, "%s%.*s", prefix, (int)(eq - spec), spec);
    snprintf(q->value, sizeof q->value, "%s", eq + 1);
}

static panel_t *panel_open(int port, const char *address)
{
    panel_t *p;
    for (p = panels; p; p = p->next)
        if (p->port == port) return p;
    p = calloc(1, sizeof *p);
    p->port = port;
    snprintf(p->mac, sizeof p->mac, "02:00:00:00:%02X:%02X", (port >> 8) & 0xFF, port & 0xFF);
    for (int i = 0; param_specs[i]; i++) param_add(p, param_specs[i], "");
    for (int d = 1; d <= 4; d++)
        for (int i = 0; door_specs[i]; i++) {
            char prefix[8];
            snprintf(prefix, sizeof prefix, "Door%d", d);
            param_add(p, door_specs[i], prefix);
        }
    snprintf(param(p, "IPAddress")->value, 64, "%s", address);
    time_t now = time(NULL);
    struct tm local;
    localtime_r(&now, &local);
    p->clock_offset = local.tm_gmtoff;                /* the panel clock starts at local time */
    for (int i = 0; i < 4; i++) table_init(&p->tab[i], table_specs[i][0], table_specs[i][1], table_specs[i][2]);
    seed_transactions(&p->tab[3]);
    p->next = panels;
    panels = p;
    return p;
}

static int is_local(const char *address)
{
    unsigned char want[16], have[16];
    struct ifaddrs *ifs, *i;
    int family = strchr(address, ':') ? AF_INET6 : AF_INET, found = 0;
    if (!strcasecmp(address, "localhost")) return 1;
    if (inet_pton(family, address, want) != 1) return 0;
    if (family == AF_INET && want[0] == 127) return 1;
    if (getifaddrs(&ifs)) return 0;
    for (i = ifs; i && !found; i = i->ifa_next) {
        if (!i->ifa_addr || i->ifa_addr->sa_family != family) continue;
        if (family == AF_INET) memcpy(have, &((struct sockaddr_in *)i->ifa_addr)->sin_addr, 4);
        else memcpy(have, &((struct sockaddr_in6 *)i->ifa_addr)->sin6_addr, 16);
        found = !memcmp(want, have, family == AF_INET ? 4 : 16);
    }
    freeifaddrs(ifs);
    return found;
}

static panel_t *panel_of(void *h)
{
    for (conn_t *c = conns; c; c = c->next)
        if (c == h) return c->panel;
    return NULL;
}

static table_t *table_of(panel_t *p, const char *name)
{
    for (int i = 0; i < 4; i++)
        if (name && !strcasecmp(p->tab[i].name, name)) return &p->tab[i];
    return NULL;
}

/* Looks up the panel and the table under the lock; returns 0 or an error code. */
static int enter(void *h, const char *tablename, panel_t **p, table_t **t)
{
    pthread_mutex_lock(&lock);
    if (!(*p = panel_of(h))) return -1;
    if (tablename && !(*t = table_of(*p, tablename))) return -100;
    return 0;
}

static int leave(int result)
{
    pthread_mutex_unlock(&lock);
    return result < 0 ? fail(result) : result;
}

/* ---- exported calls ---- */

void *Connect(const char *parameters)
{
    char buf[512], address[64] = "", passwd[64] = "", *save, *tok;
    int port = 4370;
    snprintf(buf, sizeof buf, "%s", parameters ? parameters : "");
    for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        if (!strncasecmp(tok, "ipaddress=", 10)) snprintf(address, sizeof address, "%s", tok + 10);
        else if (!strncasecmp(tok, "port=", 5)) port = atoi(tok + 5);
        else if (!strncasecmp(tok, "passwd=", 7)) snprintf(passwd, sizeof passwd, "%s", tok + 7);
    }
    if (!is_local(address)) { fail(-2); return NULL; }   /* nobody answers there */
    pthread_mutex_lock(&lock);
    panel_t *p = panel_open(port, address);
    conn_t *c = NULL;
    if (strcmp(param(p, "ComPwd")->value, passwd)) fail(-14);
    else {
        c = calloc(1, sizeof *c);
        c->panel = p;
        c->next = conns;
        conns = c;
    }
    pthread_mutex_unlock(&lock);
    return c;
}

void Disconnect(void *h)
{
    pthread_mutex_lock(&lock);
    for (conn_t **c = &conns; *c; c = &(*c)->next)
        if (*c == h) { *c = (*c)->next; free(h); break; }
    pthread_mutex_unlock(&lock);
}

int PullLastError(void) { return last_error; }

int GetDeviceParam(void *h, char *buffer, int size, const char *items)
{
    panel_t *p;
    char names[2048], out[8192] = "", *save, *tok;
    int rc = enter(h, NULL, &p, NULL);
    if (rc) return leave(rc);
    snprintf(names, sizeof names, "%s", items ? items : "");
    for (tok = strtok_r(names, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        param_t *q = param(p, tok);
        char value[64];
        if (!strcmp(tok, "DateTime")) {
            time_t t = time(NULL) + p->clock_offset;
            struct tm tm;
            gmtime_r(&t, &tm);
            snprintf(value, sizeof value, "%ld", pack_tm(&tm));
        } else if (q) snprintf(value, sizeof value, "%s", q->value);
        else return leave(-11);
        snprintf(out + strlen(out), sizeof out - strlen(out), "%s%s=%s", out[0] ? "," : "", tok, value);
    }
    if ((int)strlen(out) >= size) return leave(-3);
    strcpy(buffer, out);
    return leave(0);
}

int SetDeviceParam(void *h, const char *items)
{
    panel_t *p;
    char buf[4096], *save, *tok;
    int rc = enter(h, NULL, &p, NULL), pass;
    if (rc) return leave(rc);
    for (pass = 0; pass < 2; pass++) {                   /* checks every item, then writes */
        snprintf(buf, sizeof buf, "%s", items ? items : "");
        for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
            char *eq = strchr(tok, '=');
            if (!eq) return leave(-11);
            *eq = 0;
            param_t *q = param(p, tok);
            int clock = !strcmp(tok, "DateTime");
            if (!clock && (!q || q->readonly)) return leave(-11);
            if (pass == 0) continue;
            if (clock) p->clock_offset = (long)(unpack(atol(eq + 1)) - time(NULL));
            else snprintf(q->value, sizeof q->value, "%s", eq + 1);
        }
    }
    return leave(0);
}

int GetDeviceDataCount(void *h, const char *tablename, const char *filter, const char *options)
{
    panel_t *p; table_t *t; cond_t c;
    int rc = enter(h, tablename, &p, &t), n = 0;
    (void)options;
    if (rc || (rc = parse_pairs(t, filter ? filter : "", "\t,", &c))) return leave(rc);
    for (int i = 0; i < t->nrow; i++) n += matches(&t->rows[i], &c);
    return leave(n);
}

/* Every field is returned ("*"): a header line of column names, then a line a row, CRLF ended. */
int GetDeviceData(void *h, char *buffer, int size, const char *tablename, const char *fields,
                  const char *filter, const char *options)
{
    panel_t *p; table_t *t; cond_t c;
    int rc = enter(h, tablename, &p, &t), n = 0;
    size_t len = 0;
    (void)fields; (void)options;
    if (rc || (rc = parse_pairs(t, filter ? filter : "", "\t,", &c))) return leave(rc);
    for (int i = -1; i < t->nrow; i++) {
        if (i >= 0 && !matches(&t->rows[i], &c)) continue;
        for (int k = 0; k < t->ncol; k++) {
            const char *v = i < 0 ? t->col[k] : t->rows[i].v[k];
            if (len + strlen(v) + 3 >= (size_t)size) return leave(-3);
            len += sprintf(buffer + len, "%s%s", k ? "," : "", v);
        }
        len += sprintf(buffer + len, "\r\n");
        n += i >= 0;
    }
    return leave(n);
}

/* Lines of "Field=value" pairs split by tabs: a row with the table's key fields equal is
   updated, otherwise the line adds a row. */
int SetDeviceData(void *h, const char *tablename, const char *data, const char *options)
{
    panel_t *p; table_t *t;
    char *copy, *save, *line;
    int rc = enter(h, tablename, &p, &t);
    (void)options;
    if (rc) return leave(rc);
    char keys[256], name[40];
    snprintf(keys, sizeof keys, ",%s,", t->key);
    copy = strdup(data ? data : "");
    for (line = strtok_r(copy, "\r\n", &save); line && !rc; line = strtok_r(NULL, "\r\n", &save)) {
        cond_t v, key = {0};
        if ((rc = parse_pairs(t, line, "\t", &v))) break;
        for (int i = 0; i < v.n; i++) {
            snprintf(name, sizeof name, ",%s,", t->col[v.col[i]]);
            if (strstr(keys, name)) {
                key.col[key.n] = v.col[i];
                strcpy(key.val[key.n++], v.val[i]);
            }
        }
        row_t *r = NULL;
        for (int i = 0; key.n && i < t->nrow && !r; i++)
            if (matches(&t->rows[i], &key)) r = &t->rows[i];
        if (!r) r = row_add(t);
        for (int i = 0; i < v.n; i++) row_set(r, v.col[i], v.val[i]);
    }
    free(copy);
    return leave(rc);
}

/* "*" (or nothing) deletes every row; otherwise each line's conditions delete the rows they match. */
int DeleteDeviceData(void *h, const char *tablename, const char *data, const char *options)
{
    panel_t *p; table_t *t;
    char *copy, *save, *line;
    int rc = enter(h, tablename, &p, &t);
    (void)options;
    if (rc) return leave(rc);
    copy = strdup(data && data[0] ? data : "*");
    for (line = strtok_r(copy, "\r\n", &save); line && !rc; line = strtok_r(NULL, "\r\n", &save)) {
        cond_t c;
        if ((rc = parse_pairs(t, line, "\t,", &c))) break;
        for (int i = t->nrow - 1; i >= 0; i--)
            if (matches(&t->rows[i], &c)) row_delete(t, i);
    }
    free(copy);
    return leave(rc);
}

/* buffer: "MAC=..,IPAddress=..,ComPwd=..": the panel with that MAC and password takes the address. */
int ModifyIPAddress(const char *commtype, const char *address, const char *buffer)
{
    char buf[512], mac[32] = "", ip[64] = "", pwd[64] = "", *save, *tok;
    int rc = -2;
    (void)commtype; (void)address;
    snprintf(buf, sizeof buf, "%s", buffer ? buffer : "");
    for (tok = strtok_r(buf, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
        if (!strncasecmp(tok, "MAC=", 4)) snprintf(mac, sizeof mac, "%s", tok + 4);
        else if (!strncasecmp(tok, "IPAddress=", 10)) snprintf(ip, sizeof ip, "%s", tok + 10);
        else if (!strncasecmp(tok, "ComPwd=", 7)) snprintf(pwd, sizeof pwd, "%s", tok + 7);
    }
    pthread_mutex_lock(&lock);
    for (panel_t *p = panels; p; p = p->next) {
        param_t *q = param(p, "ComPwd");
        if (!strcasecmp(p->mac, mac) && q && !strcmp(q->value, pwd)) {
            snprintf(param(p, "IPAddress")->value, 64, "%s", ip);
            rc = 0;
        }
    }
    return leave(rc);
}

/* Writes a line per panel, "MAC=..,IP=..,SN=..,Device=..,Ver=..", CRLF ended; returns the count. */
int SearchDevice(const char *commtype, const char *address, char *buffer)
{
    int n = 0;
    size_t len = 0;
    (void)commtype; (void)address;
    pthread_mutex_lock(&lock);
    buffer[0] = 0;
    for (panel_t *p = panels; p && len < 65000; p = p->next, n++)
        len += snprintf(buffer + len, 65536 - len, "MAC=%s,IP=%s,SN=STANDIN%d,Device=C3 stand-in,Ver=%s\r\n",
                        p->mac, param(p, "IPAddress")->value, p->port, param(p, "FirmVer")->value);
    return leave(n);
}
