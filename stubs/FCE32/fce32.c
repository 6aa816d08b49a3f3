/*
 * Stand-in for FCE32.DLL, the FTP client engine behind Common.ftpFCE (declared in
 * 004_Common/src/FceNative.vb), with only the functions ftpFCE calls. Built as libFCE32.so by
 * Common.vbproj; Mono finds it through the dllmap in Common.dll.config.
 *
 * Instead of an FTP server it reads the folder-based stand-in of the central server: the FTP
 * root is <central>/ftp, where <central> is the setting CITAD_CENTRAL_DIR (an environment
 * variable; default: the folder of the running program's .exe, then "central"). A connect
 * succeeds while that folder exists; the server folder is taken below the root; a download
 * copies <root>/<server dir>/<name> to <local dir>/<name>. Backslashes in paths are read as "/".
 * Return values: >= 0 success, < 0 an error (see the FCE_E* codes below).
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define FCE_EBADCHAN   -1   /* channel out of range or not attached */
#define FCE_ENOCONNECT -2   /* no server (root folder missing) or not connected */
#define FCE_ENODIR     -3   /* server folder missing */
#define FCE_ENOLOCAL   -4   /* local folder missing */
#define FCE_ENOFILE    -5   /* file missing on the server / locally */
#define FCE_EWRITE     -6   /* local file cannot be written */

#define MAXCHAN 32
#define PATHLEN 4096

typedef struct {
    int connected;
    char root[PATHLEN], serverDir[PATHLEN], localDir[PATHLEN], logFile[PATHLEN];
    int mode, passive;
    long fileBytes, totalBytes;
} Chan;

static Chan chans[MAXCHAN];
static int attached = 0;

static void slashes(char *s) { for (; *s; s++) if (*s == '\\') *s = '/'; }

static void join(char *out, const char *a, const char *b) {
    snprintf(out, PATHLEN, "%s/%s", a, b);
    slashes(out);
}

static int isdir(const char *p) { struct stat st; return stat(p, &st) == 0 && S_ISDIR(st.st_mode); }

/* The folder of the first ".exe" argument of this process (the program Mono runs). */
static void programDir(char *out) {
    char buf[PATHLEN]; size_t n; FILE *f = fopen("/proc/self/cmdline", "rb");
    strcpy(out, ".");
    if (!f) return;
    n = fread(buf, 1, sizeof buf - 1, f); fclose(f); buf[n] = 0;
    for (size_t i = 0; i < n; i += strlen(buf + i) + 1) {
        size_t l = strlen(buf + i);
        if (l > 4 && strcasecmp(buf + i + l - 4, ".exe") == 0) {
            char *slash;
            strncpy(out, buf + i, PATHLEN - 1); out[PATHLEN - 1] = 0;
            slash = strrchr(out, '/');
            if (slash) *slash = 0; else strcpy(out, ".");
            return;
        }
    }
}

static Chan *chan(int c) { return (attached && c >= 0 && c < attached) ? &chans[c] : NULL; }

int fceAttach(int nbrChans, int keyCode) {
    (void)keyCode;
    if (nbrChans < 1 || nbrChans > MAXCHAN) return FCE_EBADCHAN;
    memset(chans, 0, sizeof chans);
    attached = nbrChans;
    return nbrChans;
}

int fceRelease(void) { attached = 0; return 0; }

int fceClose(int c) {
    Chan *ch = chan(c);
    if (!ch) return FCE_EBADCHAN;
    ch->connected = 0;
    return 0;
}

int fceConnect(int c, const char *server, const char *user, const char *pass) {
    Chan *ch = chan(c); const char *env = getenv("CITAD_CENTRAL_DIR"); char central[PATHLEN];
    (void)server; (void)user; (void)pass;
    if (!ch) return FCE_EBADCHAN;
    if (env && *env) { strncpy(central, env, PATHLEN - 1); central[PATHLEN - 1] = 0; }
    else { char d[PATHLEN]; programDir(d); join(central, d, "central"); }
    join(ch->root, central, "ftp");
    if (!isdir(ch->root)) return FCE_ENOCONNECT;
    strcpy(ch->serverDir, ch->root);
    ch->connected = 1;
    return 0;
}

int fceSetServerDir(int c, const char *dir) {
    Chan *ch = chan(c); char p[PATHLEN];
    if (!ch) return FCE_EBADCHAN;
    if (!ch->connected) return FCE_ENOCONNECT;
    join(p, ch->root, dir);
    if (!isdir(p)) return FCE_ENODIR;
    strcpy(ch->serverDir, p);
    return 0;
}

int fceSetLocalDir(int c, const char *dir) {
    Chan *ch = chan(c); char p[PATHLEN];
    if (!ch) return FCE_EBADCHAN;
    strncpy(p, dir, PATHLEN - 1); p[PATHLEN - 1] = 0; slashes(p);
    if (!isdir(p)) return FCE_ENOLOCAL;
    strcpy(ch->localDir, p);
    return 0;
}

int fceSetMode(int c, int mode) {
    Chan *ch = chan(c);
    if (!ch) return FCE_EBADCHAN;
    ch->mode = mode;
    return 0;
}

int fceSetInteger(int c, int param, int value) {
    Chan *ch = chan(c);
    if (!ch) return FCE_EBADCHAN;
    if (param == 12) ch->passive = value;   /* FCE_SET_PASSIVE */
    return 0;
}

int fceSetString(int c, int param, const char *value) {
    Chan *ch = chan(c);
    if (!ch) return FCE_EBADCHAN;
    if (param == 20) { strncpy(ch->logFile, value, PATHLEN - 1); ch->logFile[PATHLEN - 1] = 0; }  /* FCE_SET_LOG_FILE */
    return 0;
}

/* Copies the server file to the local folder; returns the number of bytes copied. */
int fceGetFile(int c, const char *name) {
    Chan *ch = chan(c); char src[PATHLEN], dst[PATHLEN], buf[65536]; FILE *in, *out; size_t n; long total = 0;
    if (!ch) return FCE_EBADCHAN;
    if (!ch->connected) return FCE_ENOCONNECT;
    join(src, ch->serverDir, name);
    join(dst, ch->localDir[0] ? ch->localDir : ".", name);
    if (!(in = fopen(src, "rb"))) return FCE_ENOFILE;
    if (!(out = fopen(dst, "wb"))) { fclose(in); return FCE_EWRITE; }
    while ((n = fread(buf, 1, sizeof buf, in)) > 0) {
        if (fwrite(buf, 1, n, out) != n) { fclose(in); fclose(out); return FCE_EWRITE; }
        total += (long)n;
    }
    fclose(in);
    if (fclose(out) != 0) return FCE_EWRITE;
    ch->fileBytes = total;
    ch->totalBytes += total;
    return (int)total;
}

int fceGetInteger(int c, int param) {
    Chan *ch = chan(c);
    if (!ch) return FCE_EBADCHAN;
    if (param == 10) return (int)ch->fileBytes;    /* FCE_GET_FILE_BYTES_RCVD */
    if (param == 11) return (int)ch->totalBytes;   /* FCE_GET_TOTAL_BYTES_RCVD */
    if (param == 15) return ch->connected;         /* FCE_GET_CONNECT_STATUS */
    return 0;
}

/* Size of the file in the local folder. */
int fceGetLocalFSize(int c, const char *name) {
    Chan *ch = chan(c); char p[PATHLEN]; struct stat st;
    if (!ch) return FCE_EBADCHAN;
    join(p, ch->localDir[0] ? ch->localDir : ".", name);
    if (stat(p, &st) != 0) return FCE_ENOFILE;
    return (int)st.st_size;
}
