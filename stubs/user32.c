/* Stand-in for user32.dll, which machines without Windows lack: only the members that
 * CustomMessageBoxAPI declares. Built as libuser32.so, which Mono loads for Lib "user32".
 * MessageBoxA calls the kept CBT hook before it shows anything, as Windows does, and shows the
 * box with xmessage (Debian's x11-utils) on the display. */
#define _GNU_SOURCE
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

#define HCBT_ACTIVATE 5

typedef int (*HOOKPROC)(int code, int wParam, int lParam);

static HOOKPROC hook;
static int dialog;
/* Captions of the button ids 1 (OK), 2 (Cancel), 6 (Yes) and 7 (No), set through the hook. */
static char *caption[8];

int SetWindowsHookExA(int idHook, HOOKPROC lpfn, int hmod, int dwThreadId)
{
    hook = lpfn;
    return 1;
}

int UnhookWindowsHookEx(int hHook)
{
    hook = NULL;
    return 1;
}

int SetDlgItemTextA(int hDlg, int nIDDlgItem, const char *lpString)
{
    if (hDlg != dialog || nIDDlgItem < 0 || nIDDlgItem > 7) return 0;
    free(caption[nIDDlgItem]);
    caption[nIDDlgItem] = strdup(lpString);
    return 1;
}

/* xmessage's font is Latin-1 and shows CR as ^M: the text goes to it in that form. */
static char *latin1(const char *s)
{
    char *out = malloc(strlen(s) + 1), *o = out;
    const unsigned char *p = (const unsigned char *)s;
    for (; *p; p++) {
        if (*p == '\r') {
            if (p[1] != '\n') *o++ = '\n';
        } else if (*p < 0x80) {
            *o++ = *p;
        } else if ((*p & 0xE0) == 0xC0) {
            *o++ = (*p & 0x1F) < 4 ? (char)(((*p & 0x1F) << 6) | (p[1] & 0x3F)) : '?';
            if (p[1]) p++;
        } else if ((*p & 0xC0) != 0x80) {
            *o++ = '?';
        }
    }
    *o = 0;
    return out;
}

/* Shows MB_OK (id 1), MB_YESNO (6, 7) or MB_YESNOCANCEL (6, 7, 2) and returns the id of the
 * pressed button; a box closed without one gives 2, or 1 for a one-button box. */
int MessageBoxA(int hWnd, char *lpText, const char *lpCaption, int uType)
{
    static const char *standard[8] = { 0, "OK", "Cancel", 0, 0, 0, "Yes", "No" };
    int ids[3] = { 1 }, count = 1, i, id, fd[2];
    char buttons[1024] = "", pressed[256] = "", *text, *c, *argv[9];
    size_t n = 0;
    pid_t pid;

    if ((uType & 0xF) == 4) ids[0] = 6, ids[1] = 7, count = 2;
    if ((uType & 0xF) == 3) ids[0] = 6, ids[1] = 7, ids[2] = 2, count = 3;
    dialog++;
    for (i = 0; i < 8; i++) {
        free(caption[i]);
        caption[i] = standard[i] ? strdup(standard[i]) : NULL;
    }
    if (hook != NULL) hook(HCBT_ACTIVATE, dialog, 0);
    for (i = 0; i < count; i++)
        n += snprintf(buttons + n, sizeof buttons - n, "%s%s:%d", i ? "," : "", caption[ids[i]], ids[i]);

    text = latin1(lpText);
    c = latin1(lpCaption);
    argv[0] = "xmessage"; argv[1] = "-center"; argv[2] = "-print"; argv[3] = "-title"; argv[4] = c;
    argv[5] = "-buttons"; argv[6] = buttons; argv[7] = text; argv[8] = NULL;
    /* xmessage keeps no other file of the program open: a pipe of another child that it held
     * would not end while the box is up. */
    if (pipe2(fd, O_CLOEXEC) == 0 && (pid = fork()) >= 0) {
        if (pid == 0) {
            dup2(fd[1], 1);
            close_range(3, ~0U, 0);
            execvp(argv[0], argv);
            perror("xmessage");
            _exit(127);
        }
        close(fd[1]);
        /* -print writes the label of the pressed button. Mono reaps child processes itself,
         * so the output, not the exit status, tells which one it was. */
        for (n = 0; n < sizeof pressed - 1 && read(fd[0], pressed + n, 1) == 1; n++);
        pressed[n] = 0;
        close(fd[0]);
        waitpid(pid, NULL, 0);
    }
    pressed[strcspn(pressed, "\n")] = 0;
    id = count == 1 ? 1 : 2;
    for (i = 0; i < count; i++)
        if (pressed[0] && strcmp(pressed, caption[ids[i]]) == 0) {
            id = ids[i];
            break;
        }
    free(text);
    free(c);

    /* Mono copies the text back into the caller's string after the call and decodes as many
     * bytes as the string has characters; a multi-byte character cut there throws. One byte
     * a character leaves the string as long as it was. */
    for (c = text = lpText; *c; c++)
        if (((unsigned char)*c & 0xC0) != 0x80) *text++ = ((unsigned char)*c < 0x80) ? *c : '?';
    *text = 0;
    return id;
}
