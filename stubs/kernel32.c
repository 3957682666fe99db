/*
 * Stand-in for the Windows DLL functions that the program calls, which are not to be had under
 * Mono here.  Loaded into the program's process with LD_PRELOAD; Mono maps kernel32.dll to the
 * process's own symbols and finds these there.
 *   GetPrivateProfileString, WritePrivateProfileString  (kernel32, IniData: SETTING.ini)
 *   SetThreadExecutionState                              (kernel32, Form1_Load / Form1_Closed)
 *   ioctl  wraps the C library's: the modem-line requests that SerialPort.Open makes succeed on
 *          a pty, which refuses them.
 * Strings arrive as UTF-8; file names with the program's backslashes.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/ioctl.h>

/* Mono copies every string argument back after the call, as many bytes as the string had
   characters: leave a valid UTF-8 prefix of that length (whole characters, then ASCII). */
static void give_back(char *s)
{
    size_t n = 0, len, keep = 0, i;
    if (!s) return;
    len = strlen(s);
    for (i = 0; i < len; i++)
        if ((s[i] & 0xC0) != 0x80) n++;
    for (i = 0; i < len && i < n;) {
        size_t w = (s[i] & 0x80) == 0 ? 1 : (s[i] & 0xE0) == 0xC0 ? 2 : (s[i] & 0xF0) == 0xE0 ? 3 : 4;
        if (i + w > n) break;
        i += w;
        keep = i;
    }
    memset(s + keep, '_', n - keep);
    s[n] = 0;
}

static char *path_of(const char *name)
{
    char *p = strdup(name), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *read_all(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *buf;
    long n;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    buf[n] = 0;
    fclose(f);
    return buf;
}

/* One line of the file: [b, e) without its line end; next is where the following line starts. */
static const char *line_end(const char *b, const char **next)
{
    const char *e = strchr(b, '\n');
    *next = e ? e + 1 : b + strlen(b);
    if (!e) e = *next;
    if (e > b && e[-1] == '\r') e--;
    return e;
}

static int is_section(const char *b, const char *e, const char *name)
{
    size_t n = strlen(name);
    return b < e && *b == '[' && (size_t)(e - b) == n + 2 && e[-1] == ']' && strncasecmp(b + 1, name, n) == 0;
}

/* Returns where the value starts when the line is "key=value", else NULL. */
static const char *is_key(const char *b, const char *e, const char *key)
{
    size_t n = strlen(key);
    const char *q = b + n;
    if ((size_t)(e - b) <= n || strncasecmp(b, key, n) != 0) return NULL;
    while (q < e && (*q == ' ' || *q == '\t')) q++;
    return q < e && *q == '=' ? q + 1 : NULL;
}

/* Finds the key in the section: sets *sec to the section's line (or NULL) and returns the key's
   line (or NULL); *end is the end of the section's last line. */
static const char *find(const char *text, const char *app, const char *key, const char **sec, const char **end)
{
    const char *b = text, *next, *e, *hit = NULL;
    *sec = NULL;
    *end = NULL;
    for (; *b; b = next) {
        e = line_end(b, &next);
        if (*b == '[') {
            if (*sec) break;
            if (is_section(b, e, app)) *sec = b;
        } else if (*sec && !hit && key && is_key(b, e, key)) {
            hit = b;
        }
        if (*sec && (b == *sec || e > b)) *end = next;
    }
    return hit;
}

int GetPrivateProfileString(char *app, char *key, char *def, char *ret, int size, char *file)
{
    char *path = path_of(file), *text = read_all(path);
    const char *sec, *end, *hit = NULL, *v, *e, *next;
    int n;
    if (text && app && key) hit = find(text, app, key, &sec, &end);
    if (hit) {
        e = line_end(hit, &next);
        v = is_key(hit, e, key);
        while (v < e && (*v == ' ' || *v == '\t')) v++;
    } else {
        v = def ? def : "";
        e = v + strlen(v);
    }
    n = (int)(e - v);
    if (n > size - 1) {
        n = size - 1;
        while (n > 0 && (v[n] & 0xC0) == 0x80) n--;
    }
    if (size > 0) {
        memcpy(ret, v, n);
        ret[n] = 0;
    }
    free(text);
    free(path);
    give_back(app);
    give_back(key);
    give_back(def);
    give_back(file);
    return size > 0 ? n : 0;
}

/* Sets key=value in the section, adding either where missing; a NULL value removes the key and a
   NULL key the section. The other lines stay as they were. */
int WritePrivateProfileString(char *app, char *key, char *val, char *file)
{
    char *path = path_of(file), *text = read_all(path);
    const char *sec, *end, *hit, *next;
    FILE *f;
    if (!text) text = strdup("");
    hit = find(text, app, key, &sec, &end);
    f = fopen(path, "wb");
    if (f) {
        if (!key && sec) {
            fwrite(text, 1, sec - text, f);
            fputs(end, f);
        } else if (hit) {
            line_end(hit, &next);
            fwrite(text, 1, hit - text, f);
            if (val) fprintf(f, "%s=%s\r\n", key, val);
            fputs(next, f);
        } else if (sec && val) {
            fwrite(text, 1, end - text, f);
            if (end > text && end[-1] != '\n') fputs("\r\n", f);
            fprintf(f, "%s=%s\r\n", key, val);
            fputs(end, f);
        } else {
            fputs(text, f);
            if (key && val) {
                if (*text && text[strlen(text) - 1] != '\n') fputs("\r\n", f);
                fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, val);
            }
        }
        fclose(f);
    }
    free(text);
    free(path);
    give_back(app);
    give_back(key);
    give_back(val);
    give_back(file);
    return f != NULL;
}

unsigned int SetThreadExecutionState(unsigned int flags)
{
    static unsigned int state;
    unsigned int prev = state;
    state = flags;
    return prev;
}

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int r;
    va_start(ap, req);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real(fd, req, arg);
    if (r == -1 && (errno == ENOTTY || errno == EINVAL) &&
        (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET) *(int *)arg = 0;
        r = 0;
    }
    return r;
}
