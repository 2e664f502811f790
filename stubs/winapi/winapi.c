/*
 * Stand-in for the Windows DLLs the program calls (user32, kernel32), for Mono on Linux.
 * Syreza.exe.config maps "user32" and "kernel32.dll" here with <dllmap>.
 *
 * user32: GetSystemMenu, EnableMenuItem and DrawMenuBar are plain stand-ins; there is no
 * system menu to change.
 * kernel32: the INI profile functions work for real on the file named by the caller:
 * WritePrivateProfileStringW, GetPrivateProfileStringW and GetPrivateProfileIntW take and give
 * UTF-16, as the program's declarations ask for; the file holds UTF-8.
 */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef uint16_t wchar16;

/* ---- user32 ---------------------------------------------------------------------------- */

int GetSystemMenu(int hWnd, int bRevert) { (void)hWnd; (void)bRevert; return 0; }
int EnableMenuItem(int hMenu, int wIDEnableItem, int wEnable) { (void)hMenu; (void)wIDEnableItem; (void)wEnable; return 0; }
int DrawMenuBar(int hWnd) { (void)hWnd; return 1; }

/* ---- INI file in memory: one entry a line ---------------------------------------------- */

typedef struct { char **line; int count; } ini_t;

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = '\0';
    return s;
}

static void ini_load(ini_t *ini, const char *path)
{
    FILE *f = fopen(path, "rb");
    char buf[65536];
    ini->line = NULL;
    ini->count = 0;
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = '\0';
        ini->line = realloc(ini->line, sizeof(char *) * (ini->count + 1));
        ini->line[ini->count++] = strdup(buf);
    }
    fclose(f);
}

static int ini_save(ini_t *ini, const char *path)
{
    FILE *f = fopen(path, "wb");
    int i;
    if (!f) return 0;
    for (i = 0; i < ini->count; i++)
        if (ini->line[i]) fprintf(f, "%s\r\n", ini->line[i]);
    fclose(f);
    return 1;
}

static void ini_free(ini_t *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->line[i]);
    free(ini->line);
}

/* Index of the line "[app]", or -1. */
static int find_section(ini_t *ini, const char *app)
{
    int i;
    for (i = 0; i < ini->count; i++) {
        char *s;
        size_t n;
        if (!ini->line[i]) continue;
        s = trim(ini->line[i]);
        n = strlen(s);
        if (n >= 2 && s[0] == '[' && s[n - 1] == ']' && strlen(app) == n - 2 && strncasecmp(s + 1, app, n - 2) == 0)
            return i;
    }
    return -1;
}

/* Index after the last line of the section starting at sec. */
static int section_end(ini_t *ini, int sec)
{
    int i;
    for (i = sec + 1; i < ini->count; i++)
        if (ini->line[i] && trim(ini->line[i])[0] == '[') break;
    return i;
}

/* Index of the line "key=value" in the section, or -1. */
static int find_key(ini_t *ini, int sec, const char *key)
{
    int i, end = section_end(ini, sec);
    for (i = sec + 1; i < end; i++) {
        char *eq, *s;
        if (!ini->line[i]) continue;
        eq = strchr(ini->line[i], '=');
        if (!eq) continue;
        s = strndup(ini->line[i], eq - ini->line[i]);
        if (strcasecmp(trim(s), key) == 0) { free(s); return i; }
        free(s);
    }
    return -1;
}

static void insert_line(ini_t *ini, int at, char *text)
{
    ini->line = realloc(ini->line, sizeof(char *) * (ini->count + 1));
    memmove(ini->line + at + 1, ini->line + at, sizeof(char *) * (ini->count - at));
    ini->line[at] = text;
    ini->count++;
}

/* The value of app/key as a new UTF-8 string, or NULL when the section or key is missing. */
static char *ini_get(const char *path, const char *app, const char *key)
{
    ini_t ini;
    int sec, k;
    char *value = NULL;
    ini_load(&ini, path);
    sec = find_section(&ini, app);
    if (sec >= 0 && (k = find_key(&ini, sec, key)) >= 0)
        value = strdup(trim(strchr(ini.line[k], '=') + 1));
    ini_free(&ini);
    return value;
}

/* A NULL key deletes the section, a NULL value deletes the key, else the key is set (UTF-8). */
static int ini_set(const char *app, const char *key, const char *value, const char *path)
{
    ini_t ini;
    int sec, k, ok;
    if (!app || !path) return 0;
    ini_load(&ini, path);
    sec = find_section(&ini, app);
    if (!key) {
        if (sec >= 0) {
            int i, end = section_end(&ini, sec);
            for (i = sec; i < end; i++) { free(ini.line[i]); ini.line[i] = NULL; }
        }
    } else {
        k = sec >= 0 ? find_key(&ini, sec, key) : -1;
        if (!value) {
            if (k >= 0) { free(ini.line[k]); ini.line[k] = NULL; }
        } else {
            char *text = malloc(strlen(key) + strlen(value) + 2);
            sprintf(text, "%s=%s", key, value);
            if (k >= 0) {
                free(ini.line[k]);
                ini.line[k] = text;
            } else {
                if (sec < 0) {
                    char *head = malloc(strlen(app) + 3);
                    sprintf(head, "[%s]", app);
                    insert_line(&ini, ini.count, head);
                    sec = ini.count - 1;
                }
                insert_line(&ini, section_end(&ini, sec), text);
            }
        }
    }
    ok = ini_save(&ini, path);
    ini_free(&ini);
    return ok;
}

/* ---- UTF-16 <-> UTF-8 ------------------------------------------------------------------- */

static char *to_utf8(const wchar16 *w)
{
    size_t n = 0, i = 0;
    char *s, *p;
    if (!w) return NULL;
    while (w[n]) n++;
    s = p = malloc(n * 3 + 1);
    while (i < n) {
        uint32_t c = w[i++];
        if (c >= 0xD800 && c < 0xDC00 && i < n && w[i] >= 0xDC00 && w[i] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (w[i++] - 0xDC00);
        if (c < 0x80) *p++ = (char)c;
        else if (c < 0x800) { *p++ = 0xC0 | (c >> 6); *p++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *p++ = 0xE0 | (c >> 12); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
        else { *p++ = 0xF0 | (c >> 18); *p++ = 0x80 | ((c >> 12) & 0x3F); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
    }
    *p = '\0';
    return s;
}

/* Copies UTF-8 s into buf as UTF-16, at most size - 1 units and a terminator; returns the units copied. */
static int from_utf8(const char *s, wchar16 *buf, int size)
{
    const unsigned char *p = (const unsigned char *)s;
    int n = 0;
    if (size <= 0) return 0;
    while (*p) {
        uint32_t c = *p++;
        if (c >= 0xF0) { c = (c & 0x07) << 18; c |= (*p++ & 0x3F) << 12; c |= (*p++ & 0x3F) << 6; c |= *p++ & 0x3F; }
        else if (c >= 0xE0) { c = (c & 0x0F) << 12; c |= (*p++ & 0x3F) << 6; c |= *p++ & 0x3F; }
        else if (c >= 0xC0) { c = (c & 0x1F) << 6; c |= *p++ & 0x3F; }
        if (c >= 0x10000) {
            if (n + 2 > size - 1) break;
            c -= 0x10000;
            buf[n++] = 0xD800 + (c >> 10);
            buf[n++] = 0xDC00 + (c & 0x3FF);
        } else {
            if (n + 1 > size - 1) break;
            buf[n++] = (wchar16)c;
        }
    }
    buf[n] = 0;
    return n;
}

int WritePrivateProfileStringW(const wchar16 *app, const wchar16 *key, const wchar16 *value, const wchar16 *path)
{
    char *a = to_utf8(app), *k = to_utf8(key), *v = to_utf8(value), *f = to_utf8(path);
    int ok = ini_set(a, k, v, f);
    free(a); free(k); free(v); free(f);
    return ok;
}

/* The value of the key, or the default (NULL counts as ""), cut to fit the buffer. */
int GetPrivateProfileStringW(const wchar16 *app, const wchar16 *key, const wchar16 *def,
                             wchar16 *buf, int size, const wchar16 *path)
{
    char *a = to_utf8(app), *k = to_utf8(key), *d = to_utf8(def), *f = to_utf8(path);
    char *value = (a && k && f) ? ini_get(f, a, k) : NULL;
    int n = from_utf8(value ? value : (d ? trim(d) : ""), buf, size);
    free(a); free(k); free(d); free(f); free(value);
    return n;
}

/* The value read as a decimal integer; the default when the key is missing or empty. */
int GetPrivateProfileIntW(const wchar16 *app, const wchar16 *key, int def, const wchar16 *path)
{
    char *a = to_utf8(app), *k = to_utf8(key), *f = to_utf8(path);
    char *value = (a && k && f) ? ini_get(f, a, k) : NULL;
    int result = (value && *value) ? (int)strtol(value, NULL, 10) : def;
    free(a); free(k); free(f); free(value);
    return result;
}
