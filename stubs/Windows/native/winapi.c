/*
 * Stands in for the Windows DLL functions the parts call through Declare / DllImport, which do not
 * exist on Linux: shell32 SHFileOperationA / SHFileOperationW, mpr WNetGetConnectionA, kernel32
 * SetProcessWorkingSetSize / CloseHandle, advapi32 LogonUser and user32 IsWindow / ShowWindow /
 * SetForegroundWindow / SetLayeredWindowAttributes.
 * Built as libwinapi.so into out/ and reached through Mono's dllmap in each program's .exe.config
 * (see README.md in this folder). Structures follow the parts' own declarations.
 * Errors are returned, and left for Marshal.GetLastWin32Error in errno, as Win32 error codes.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <ftw.h>
#include <limits.h>
#include <malloc.h>
#include <mntent.h>
#include <pwd.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>
#include <X11/Xlib.h>
#include <X11/Xatom.h>

#define NO_ERROR 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_PARAMETER 87
#define ERROR_NOT_SUPPORTED 50
#define ERROR_MORE_DATA 234
#define ERROR_INVALID_WINDOW_HANDLE 1400
#define ERROR_LOGON_FAILURE 1326
#define ERROR_NOT_CONNECTED 2250
#define DE_UNKNOWN 0x402

static int win32_error(int e)
{
    switch (e) {
    case ENOENT: case ENOTDIR: return ERROR_FILE_NOT_FOUND;
    case EACCES: case EPERM: case EROFS: return ERROR_ACCESS_DENIED;
    default: return DE_UNKNOWN;
    }
}

/* ---------------------------------------------------------------- shell32 */

/* Laid out as 001 declares it (hwnd, wFunc As IntPtr, pFrom, pTo, fFlags As Integer, fAnyOperationsAborted As Boolean, ...). */
typedef struct {
    void *hwnd;
    intptr_t wFunc;
    const char *pFrom;
    const char *pTo;
    int fFlags;
    int fAnyOperationsAborted;
    void *hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCTA;

#define FO_DELETE 3
#define FOF_ALLOWUNDO 0x40

static int remove_entry(const char *path, const struct stat *st, int flag, struct FTW *ftw)
{
    (void)st; (void)flag; (void)ftw;
    return remove(path);
}

static void mkdirs(const char *dir)
{
    char tmp[PATH_MAX];
    snprintf(tmp, sizeof tmp, "%s", dir);
    for (char *p = tmp + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(tmp, 0700); *p = '/'; }
    mkdir(tmp, 0700);
}

/* Percent-encodes a path for the Path= line of a .trashinfo file. */
static void url_encode(const char *in, char *out, size_t size)
{
    size_t n = 0;
    for (; *in && n + 4 < size; in++) {
        unsigned char c = (unsigned char)*in;
        if ((c >= 'a' && c <= 'z') || (c >= 'A' && c <= 'Z') || (c >= '0' && c <= '9') || strchr("/-_.~", c))
            out[n++] = (char)c;
        else
            n += (size_t)sprintf(out + n, "%%%02X", c);
    }
    out[n] = 0;
}

/* Moves abs into the trash folder trash (files/ + info/, freedesktop.org layout); shown is the Path= value. */
static int move_to_trash(const char *abs, const char *trash, const char *shown)
{
    char files[PATH_MAX], info[PATH_MAX], target[PATH_MAX], infofile[PATH_MAX], name[NAME_MAX + 1], enc[PATH_MAX * 3];
    snprintf(files, sizeof files, "%s/files", trash);
    snprintf(info, sizeof info, "%s/info", trash);
    mkdirs(files);
    mkdirs(info);
    const char *base = strrchr(abs, '/') ? strrchr(abs, '/') + 1 : abs;
    int fd = -1;
    for (int i = 1; i < 10000 && fd < 0; i++) {
        if (i == 1) snprintf(name, sizeof name, "%s", base); else snprintf(name, sizeof name, "%s.%d", base, i);
        snprintf(infofile, sizeof infofile, "%s/%s.trashinfo", info, name);
        snprintf(target, sizeof target, "%s/%s", files, name);
        struct stat st;
        if (lstat(target, &st) == 0) continue;
        fd = open(infofile, O_WRONLY | O_CREAT | O_EXCL, 0600);
    }
    if (fd < 0) return errno;
    char date[32];
    time_t now = time(NULL);
    strftime(date, sizeof date, "%Y-%m-%dT%H:%M:%S", localtime(&now));
    url_encode(shown, enc, sizeof enc);
    dprintf(fd, "[Trash Info]\nPath=%s\nDeletionDate=%s\n", enc, date);
    close(fd);
    if (rename(abs, target) != 0) {
        int e = errno;
        unlink(infofile);
        return e;
    }
    return 0;
}

/* The Recycle Bin: the user's trash ($XDG_DATA_HOME/Trash), or $topdir/.Trash-$uid on another file system. */
static int recycle(const char *path)
{
    char abs[PATH_MAX], trash[PATH_MAX];
    if (!realpath(path, abs)) return errno;
    const char *data = getenv("XDG_DATA_HOME");
    if (data && *data) snprintf(trash, sizeof trash, "%s/Trash", data);
    else snprintf(trash, sizeof trash, "%s/.local/share/Trash", getenv("HOME") ? getenv("HOME") : "/tmp");
    int e = move_to_trash(abs, trash, abs);
    if (e != EXDEV) return e;
    /* top directory of the file system holding abs */
    struct stat st, up;
    char top[PATH_MAX], parent[PATH_MAX];
    if (stat(abs, &st) != 0) return errno;
    snprintf(top, sizeof top, "%s", abs);
    while (strcmp(top, "/") != 0) {
        snprintf(parent, sizeof parent, "%s", top);
        char *slash = strrchr(parent, '/');
        if (slash == parent) slash[1] = 0; else *slash = 0;
        if (stat(parent, &up) != 0 || up.st_dev != st.st_dev) break;
        snprintf(top, sizeof top, "%s", parent);
    }
    int root = strcmp(top, "/") == 0;
    snprintf(trash, sizeof trash, "%s/.Trash-%u", root ? "" : top, (unsigned)getuid());
    return move_to_trash(abs, trash, abs + (root ? 1 : strlen(top) + 1));
}

int SHFileOperationA(SHFILEOPSTRUCTA *op)
{
    if (!op || !op->pFrom) return ERROR_INVALID_PARAMETER;
    op->fAnyOperationsAborted = 0;
    if (op->wFunc != FO_DELETE) return ERROR_NOT_SUPPORTED;
    /* pFrom: names separated by NUL, ended by an empty name */
    for (const char *p = op->pFrom; *p; p += strlen(p) + 1) {
        char path[PATH_MAX];
        snprintf(path, sizeof path, "%s", p);
        for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
        struct stat st;
        if (lstat(path, &st) != 0) return errno = ERROR_FILE_NOT_FOUND;
        int e = (op->fFlags & FOF_ALLOWUNDO) ? recycle(path)
              : (nftw(path, remove_entry, 16, FTW_DEPTH | FTW_PHYS) == 0 ? 0 : errno);
        if (e) return errno = win32_error(e);
    }
    return NO_ERROR;
}
/* The Unicode entry point: the names in pFrom (UTF-16, NUL-separated, ended by an empty name) are
   turned into UTF-8 and handed to SHFileOperationA. */
int SHFileOperationW(SHFILEOPSTRUCTA *op)
{
    if (!op || !op->pFrom) return ERROR_INVALID_PARAMETER;
    const uint16_t *w = (const uint16_t *)op->pFrom;
    size_t n = 0;
    while (w[n] || w[n + 1]) n++;
    char *from = calloc(n * 3 + 3, 1), *o = from;
    if (!from) return ERROR_INVALID_PARAMETER;
    for (size_t i = 0; i < n + 1; i++) {
        uint32_t c = w[i];
        if (c >= 0xD800 && c < 0xDC00 && w[i + 1] >= 0xDC00 && w[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (w[++i] - 0xDC00);
        if (c < 0x80) *o++ = (char)c;
        else if (c < 0x800) { *o++ = (char)(0xC0 | c >> 6); *o++ = (char)(0x80 | (c & 0x3F)); }
        else if (c < 0x10000) { *o++ = (char)(0xE0 | c >> 12); *o++ = (char)(0x80 | (c >> 6 & 0x3F)); *o++ = (char)(0x80 | (c & 0x3F)); }
        else { *o++ = (char)(0xF0 | c >> 18); *o++ = (char)(0x80 | (c >> 12 & 0x3F)); *o++ = (char)(0x80 | (c >> 6 & 0x3F)); *o++ = (char)(0x80 | (c & 0x3F)); }
    }
    SHFILEOPSTRUCTA a = *op;
    a.pFrom = from;
    int e = SHFileOperationA(&a);
    op->fAnyOperationsAborted = a.fAnyOperationsAborted;
    free(from);
    return e;
}
/* ---------------------------------------------------------------- mpr */

/* A "drive" is connected when it is the mount point of a network file system; the remote name is its source. */
int WNetGetConnectionA(const char *local, char *remote, unsigned int *length)
{
    if (!local || !length) return errno = ERROR_INVALID_PARAMETER;
    char name[PATH_MAX];
    snprintf(name, sizeof name, "%s", local);
    for (char *c = name; *c; c++) if (*c == '\\') *c = '/';
    static const char *network[] = { "cifs", "smb3", "smbfs", "nfs", "nfs4", "fuse.sshfs", "9p", NULL };
    FILE *mounts = setmntent("/proc/mounts", "r");
    if (!mounts) return errno = ERROR_NOT_CONNECTED;
    struct mntent *m;
    int result = ERROR_NOT_CONNECTED;
    while ((m = getmntent(mounts))) {
        if (strcmp(m->mnt_dir, name) != 0) continue;
        int net = 0;
        for (int i = 0; network[i]; i++) if (strcmp(m->mnt_type, network[i]) == 0) net = 1;
        if (!net) continue;
        size_t need = strlen(m->mnt_fsname) + 1;
        if (!remote || *length < need) { *length = (unsigned int)need; result = ERROR_MORE_DATA; break; }
        strcpy(remote, m->mnt_fsname);
        for (char *c = remote; *c; c++) if (*c == '/') *c = '\\';
        result = NO_ERROR;
        break;
    }
    endmntent(mounts);
    return errno = result;
}

/* ---------------------------------------------------------------- kernel32 */

/* (-1, -1) asks to trim the working set: hand freed heap pages back to the system. */
int SetProcessWorkingSetSize(void *process, int minimum, int maximum)
{
    (void)process;
    if (minimum != -1 || maximum != -1) { errno = ERROR_NOT_SUPPORTED; return 0; }
    malloc_trim(0);
    return 1;
}

/* LogonUser's token here is a number standing for the account: there is nothing to free. */
int CloseHandle(void *handle)
{
    (void)handle;
    return 1;
}

/* ---------------------------------------------------------------- advapi32 */

/*
 * Windows sign-in can't be had here. LogonUser checks the name and password against this machine's
 * own accounts through PAM (service "other"); the domain must be empty, "." or this machine's name.
 * The token handed back is a number standing for the account (it is never used as a real token).
 */
struct pam_message { int msg_style; const char *msg; };
struct pam_response { char *resp; int resp_retcode; };
struct pam_conv { int (*conv)(int, const struct pam_message **, struct pam_response **, void *); void *appdata_ptr; };
#define PAM_PROMPT_ECHO_OFF 1
#define PAM_PROMPT_ECHO_ON 2
#define PAM_SILENT 0x8000

struct credentials { const char *user, *password; };

static int answer(int n, const struct pam_message **msg, struct pam_response **resp, void *data)
{
    struct credentials *c = data;
    struct pam_response *r = calloc((size_t)n, sizeof *r);
    if (!r) return 5; /* PAM_BUF_ERR */
    for (int i = 0; i < n; i++) {
        if (msg[i]->msg_style == PAM_PROMPT_ECHO_OFF) r[i].resp = strdup(c->password);
        else if (msg[i]->msg_style == PAM_PROMPT_ECHO_ON) r[i].resp = strdup(c->user);
    }
    *resp = r;
    return 0;
}

static int local_domain(const char *domain)
{
    char host[256] = "";
    if (!domain || !*domain || strcmp(domain, ".") == 0) return 1;
    gethostname(host, sizeof host - 1);
    char *dot = strchr(host, '.');
    if (strcasecmp(domain, host) == 0) return 1;
    if (dot) *dot = 0;
    return strcasecmp(domain, host) == 0;
}

int LogonUser(const char *user, const char *domain, const char *password, int type, int provider, void **token)
{
    (void)type; (void)provider;
    if (token) *token = NULL;
    if (!user || !password) { errno = ERROR_INVALID_PARAMETER; return 0; }
    char name[256];
    const char *slash = strchr(user, '\\'), *at = strchr(user, '@');
    if (slash) { snprintf(name, sizeof name, "%.*s", (int)(slash - user), user); domain = name; user = slash + 1; }
    if (!local_domain(domain)) { errno = ERROR_LOGON_FAILURE; return 0; }
    char account[256];
    snprintf(account, sizeof account, "%s", user);
    if (at && !slash) { account[at - user] = 0; if (!local_domain(at + 1)) { errno = ERROR_LOGON_FAILURE; return 0; } }
    struct passwd *pw = getpwnam(account);
    if (!pw) { errno = ERROR_LOGON_FAILURE; return 0; }

    void *pam = dlopen("libpam.so.0", RTLD_NOW);
    if (!pam) { errno = ERROR_NOT_SUPPORTED; return 0; }
    int (*pam_start)(const char *, const char *, const struct pam_conv *, void **) = (int (*)(const char *, const char *, const struct pam_conv *, void **))dlsym(pam, "pam_start");
    int (*pam_authenticate)(void *, int) = (int (*)(void *, int))dlsym(pam, "pam_authenticate");
    int (*pam_acct_mgmt)(void *, int) = (int (*)(void *, int))dlsym(pam, "pam_acct_mgmt");
    int (*pam_end)(void *, int) = (int (*)(void *, int))dlsym(pam, "pam_end");
    struct credentials c = { account, password };
    struct pam_conv conv = { answer, &c };
    void *h = NULL;
    int rc = pam_start("other", account, &conv, &h);
    if (rc == 0) rc = pam_authenticate(h, PAM_SILENT);
    if (rc == 0) rc = pam_acct_mgmt(h, PAM_SILENT);
    if (h) pam_end(h, rc);
    dlclose(pam);
    if (rc != 0) { errno = ERROR_LOGON_FAILURE; return 0; }
    if (token) *token = (void *)(uintptr_t)(0x10000u + (unsigned)pw->pw_uid);
    return 1;
}

int LogonUserA(const char *user, const char *domain, const char *password, int type, int provider, void **token)
{
    return LogonUser(user, domain, password, type, provider, token);
}

/* ---------------------------------------------------------------- user32 */

/* A window handle of Mono's WinForms is an X11 window id; these act on its top-level window. */
static Display *display(void)
{
    static Display *d;
    if (!d) d = XOpenDisplay(NULL);
    return d;
}

static int bad_window;
static int ignore_error(Display *d, XErrorEvent *e) { (void)d; (void)e; bad_window = 1; return 0; }

static Window top_level(Display *d, Window w)
{
    Window root, parent, *children;
    unsigned int n;
    for (;;) {
        bad_window = 0;
        if (!XQueryTree(d, w, &root, &parent, &children, &n) || bad_window) return 0;
        if (children) XFree(children);
        if (parent == root || parent == 0) return w;
        w = parent;
    }
}

static Window window_of(void *hwnd)
{
    Display *d = display();
    if (!d || !hwnd) return 0;
    XErrorHandler old = XSetErrorHandler(ignore_error);
    Window w = top_level(d, (Window)(uintptr_t)hwnd);
    XSync(d, False);
    XSetErrorHandler(old);
    return bad_window ? 0 : w;
}

int IsWindow(void *hwnd)
{
    return window_of(hwnd) != 0;
}

int ShowWindow(void *hwnd, int command)
{
    Window w = window_of(hwnd);
    if (!w) { errno = ERROR_INVALID_WINDOW_HANDLE; return 0; }
    XWindowAttributes a;
    XGetWindowAttributes(display(), w, &a);
    int was_visible = a.map_state == IsViewable;
    if (command == 0) XUnmapWindow(display(), w);           /* SW_HIDE */
    else if (command == 6 || command == 2 || command == 7) XIconifyWindow(display(), w, DefaultScreen(display())); /* minimize */
    else XMapRaised(display(), w);
    XFlush(display());
    return was_visible;
}

int SetForegroundWindow(void *hwnd)
{
    Window w = window_of(hwnd);
    if (!w) return 0;
    Display *d = display();
    XEvent e;
    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = w;
    e.xclient.message_type = XInternAtom(d, "_NET_ACTIVE_WINDOW", False);
    e.xclient.format = 32;
    e.xclient.data.l[0] = 2; /* from a pager/tool: honoured by window managers */
    e.xclient.data.l[1] = CurrentTime;
    XSendEvent(d, DefaultRootWindow(d), False, SubstructureRedirectMask | SubstructureNotifyMask, &e);
    XRaiseWindow(d, w);
    XFlush(d);
    return 1;
}

/* LWA_ALPHA (2): window opacity through the _NET_WM_WINDOW_OPACITY property. */
int SetLayeredWindowAttributes(void *hwnd, unsigned int key, unsigned char alpha, unsigned int flags)
{
    (void)key;
    Window w = window_of(hwnd);
    if (!w) { errno = ERROR_INVALID_WINDOW_HANDLE; return 0; }
    if (flags & 2) {
        unsigned long opacity = (unsigned long)alpha * 0xFFFFFFFFul / 255ul;
        XChangeProperty(display(), w, XInternAtom(display(), "_NET_WM_WINDOW_OPACITY", False), XA_CARDINAL, 32,
                        PropModeReplace, (unsigned char *)&opacity, 1);
        XFlush(display());
    }
    return 1;
}
