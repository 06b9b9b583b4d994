/*
 * Stand-in for the Windows shell folder browser, for running InetFileDump under Mono on Linux.
 * It is not Windows code: Mono binds DialogFolderSelect's Declare ... Lib "shell32", "ole32" and
 * "user32" to native libraries, so the Makefile links this one file as libshell32.so,
 * libole32.so and libuser32.so. Only the six functions DialogFolderSelect declares are here.
 *
 * An ID list is a folder's path in memory from malloc. SHBrowseForFolder calls the caller's
 * callback as the shell does, then lets the user choose a folder with Debian's yad.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/stat.h>
#include <sys/wait.h>

#define MAX_PATH 260
#define WM_USER 0x400
#define BFFM_INITIALIZED 1
#define BFFM_SELCHANGED 2
#define BFFM_SETSTATUSTEXTA (WM_USER + 100)
#define BFFM_SETSELECTIONA (WM_USER + 102)
#define E_INVALIDARG ((int)0x80070057)

typedef int (*BrowseCallback)(void *hwnd, int uMsg, void *lParam, void *lpData);

/* Same field order as DialogFolderSelect.BROWSEINFO. */
typedef struct {
    void *hwndOwner;
    char *pidlTopFolder;
    char *pszDisplayName;
    const char *lpszTitle;
    int ulFlags;
    BrowseCallback lpfn;
    void *lParam;
    int iImage;
} BROWSEINFO;

/* The per-call dialog state; its address is the window handle handed to the callback. */
typedef struct {
    char *start;
} Dialog;

/* IMalloc: IUnknown's three methods, then DialogFolderSelect's six, in its order. */
typedef struct Malloc Malloc;
typedef struct {
    int (*QueryInterface)(Malloc *self, const void *riid, void **ppv);
    unsigned (*AddRef)(Malloc *self);
    unsigned (*Release)(Malloc *self);
    void *(*Alloc)(Malloc *self, int cb);
    void *(*Realloc)(Malloc *self, void *pv, int cb);
    void (*Free)(Malloc *self, void *pv);
    int (*GetSize)(Malloc *self, void *pv);
    int (*DidAlloc)(Malloc *self, void *pv);
    void (*HeapMinimize)(Malloc *self);
} MallocVtbl;
struct Malloc { const MallocVtbl *vtbl; };

static int MallocQueryInterface(Malloc *self, const void *riid, void **ppv) { (void)riid; *ppv = self; return 0; }
static unsigned MallocAddRef(Malloc *self) { (void)self; return 1; }
static unsigned MallocRelease(Malloc *self) { (void)self; return 1; }
static void *MallocAlloc(Malloc *self, int cb) { (void)self; return malloc(cb); }
static void *MallocRealloc(Malloc *self, void *pv, int cb) { (void)self; return realloc(pv, cb); }
static void MallocFree(Malloc *self, void *pv) { (void)self; free(pv); }
static int MallocGetSize(Malloc *self, void *pv) { (void)self; (void)pv; return -1; }
static int MallocDidAlloc(Malloc *self, void *pv) { (void)self; (void)pv; return -1; }
static void MallocHeapMinimize(Malloc *self) { (void)self; }

static const MallocVtbl mallocVtbl = {
    MallocQueryInterface, MallocAddRef, MallocRelease, MallocAlloc, MallocRealloc,
    MallocFree, MallocGetSize, MallocDidAlloc, MallocHeapMinimize
};
static Malloc shellMalloc = { &mallocVtbl };

int OleInitialize(void *pvReserved) { (void)pvReserved; return 0; }

int SHGetMalloc(Malloc **ppMalloc) { *ppMalloc = &shellMalloc; return 0; }

int SHGetPathFromIDListA(const char *pidl, char *pszPath)
{
    if (pidl == NULL) return 0;
    snprintf(pszPath, MAX_PATH, "%s", pidl);
    return 1;
}

/* Desktop (0), the only folder the program asks for, is the user's home folder. */
int SHGetSpecialFolderLocation(void *hwnd, int nFolder, char **ppidl)
{
    const char *home = getenv("HOME");
    (void)hwnd;
    if (nFolder != 0) return E_INVALIDARG;
    *ppidl = strdup(home ? home : "/");
    return 0;
}

/* wParam non-zero: lParam is a path; zero: an ID list, which here is a path too. */
int SendMessageA(void *hWnd, int Msg, int wParam, void *lParam)
{
    Dialog *dialog = hWnd;
    (void)wParam;
    if (Msg == BFFM_SETSELECTIONA && lParam != NULL) {
        free(dialog->start);
        dialog->start = strdup(lParam);
        return 1;
    }
    return Msg == BFFM_SETSTATUSTEXTA;
}

/* Runs yad and returns the folder chosen, from malloc, or NULL on Cancel or with no yad. */
static char *ChooseFolder(const char *start, const char *title)
{
    char filename[MAX_PATH + 16], titleArg[MAX_PATH + 16], chosen[4096];
    int fds[2], status;
    struct stat info;
    size_t length = 0;
    ssize_t got;
    pid_t pid;

    snprintf(filename, sizeof filename, "--filename=%s/", start);
    snprintf(titleArg, sizeof titleArg, "--title=%s", title ? title : "Browse For Folder");
    if (pipe(fds) != 0) return NULL;
    pid = fork();
    if (pid == 0) {
        dup2(fds[1], STDOUT_FILENO);
        close(fds[0]);
        close(fds[1]);
        execlp("yad", "yad", "--file", "--directory", filename, titleArg, (char *)NULL);
        _exit(127);
    }
    close(fds[1]);
    while (pid > 0 && length < sizeof chosen - 1 &&
           (got = read(fds[0], chosen + length, sizeof chosen - 1 - length)) > 0)
        length += (size_t)got;
    close(fds[0]);
    if (pid < 0 || waitpid(pid, &status, 0) != pid || !WIFEXITED(status) || WEXITSTATUS(status) != 0)
        return NULL;
    chosen[length] = '\0';
    while (length > 1 && (chosen[length - 1] == '\n' || chosen[length - 1] == '/'))
        chosen[--length] = '\0';
    /* Like the shell's browser with RestrictToFileSystem, only an existing folder is handed back. */
    if (length == 0 || stat(chosen, &info) != 0 || !S_ISDIR(info.st_mode)) return NULL;
    return strdup(chosen);
}

char *SHBrowseForFolder(BROWSEINFO *lpbi)
{
    Dialog dialog = { NULL };
    const char *root = lpbi->pidlTopFolder ? lpbi->pidlTopFolder : "/";
    char *selected, *chosen, *name;

    if (lpbi->lpfn) lpbi->lpfn(&dialog, BFFM_INITIALIZED, NULL, lpbi->lParam);
    if (dialog.start == NULL) dialog.start = strdup(root);
    if (lpbi->lpfn) {
        selected = strdup(dialog.start);
        lpbi->lpfn(&dialog, BFFM_SELCHANGED, selected, lpbi->lParam);
        free(selected);
    }
    chosen = ChooseFolder(dialog.start, lpbi->lpszTitle);
    free(dialog.start);
    if (chosen && lpbi->pszDisplayName) {
        name = strrchr(chosen, '/');
        snprintf(lpbi->pszDisplayName, MAX_PATH, "%s", name && name[1] ? name + 1 : chosen);
    }
    return chosen;
}
