/* STAND-IN for the few kernel32 calls DalroLio makes (Windows only): GetVolumeInformationA,
 * GetPrivateProfileString and WritePrivateProfileSectionA. Mapped to this library by
 * DalroLio.dll.config. Paths are taken as Windows writes them: a drive letter is dropped, a
 * backslash separates folders, and a bare INI file name lives in the folder named by WINDIR
 * (the current folder when WINDIR is not set). */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/statvfs.h>

static void unix_path(const char *in, char *out, size_t size, int bare_in_windir)
{
    const char *dir = getenv("WINDIR");
    size_t n;
    if (isalpha((unsigned char)in[0]) && in[1] == ':') in += 2;
    if (bare_in_windir && !strchr(in, '\\') && !strchr(in, '/'))
        snprintf(out, size, "%s/%s", dir ? dir : ".", in);
    else
        snprintf(out, size, "%s", in);
    for (n = 0; out[n]; n++)
        if (out[n] == '\\') out[n] = '/';
    if (!out[0]) snprintf(out, size, "/");
}

int GetVolumeInformationA(const char *root, char *volName, int volSize, uint32_t *serial,
                          int *maxComponent, int *flags, char *fsName, int fsSize)
{
    char path[4096];
    struct statvfs st;
    unix_path(root ? root : "/", path, sizeof path, 0);
    if (statvfs(path, &st) != 0) return 0;
    if (serial) *serial = (uint32_t)(st.f_fsid ^ (st.f_fsid >> 32));
    if (maxComponent) *maxComponent = (int)st.f_namemax;
    if (flags) *flags = 0;
    if (volName && volSize > 0) volName[0] = 0;
    if (fsName && fsSize > 0) snprintf(fsName, fsSize, "%s", "ext");
    return 1;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Whether the trimmed line is a section header; if so, *match says whether it names app. */
static int section_header(char *l, const char *app, int *match)
{
    char *close;
    if (*l != '[') return 0;
    close = strchr(l, ']');
    if (close) *close = 0;
    *match = strcasecmp(trim(l + 1), app) == 0;
    return 1;
}

/* Reads one key of one section; keys and section names match without regard to case. */
int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret,
                            int size, const char *file)
{
    char path[4096], line[4096];
    const char *value = def ? def : "";
    char found[4096];
    int in_section = 0;
    FILE *f;
    unix_path(file, path, sizeof path, 1);
    f = fopen(path, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *l = trim(line), *eq;
            if (!section_header(l, app, &in_section) && in_section && (eq = strchr(l, '=')) != NULL) {
                *eq = 0;
                if (strcasecmp(trim(l), key) == 0) {
                    snprintf(found, sizeof found, "%s", trim(eq + 1));
                    value = found;
                    break;
                }
            }
        }
        fclose(f);
    }
    if (size <= 0) return 0;
    snprintf(ret, size, "%s", value);
    return (int)strlen(ret);
}

/* Replaces the whole section (or adds it) with the NUL-separated key=value entries given. */
long WritePrivateProfileSectionA(const char *app, const char *entries, const char *file)
{
    char path[4096], line[4096], *old = NULL;
    size_t oldlen = 0;
    int skipping = 0;
    const char *e;
    FILE *f, *out;
    unix_path(file, path, sizeof path, 1);
    f = fopen(path, "r");
    out = open_memstream(&old, &oldlen);
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char copy[4096], *l;
            snprintf(copy, sizeof copy, "%s", line);
            l = trim(copy);
            section_header(l, app, &skipping);
            if (!skipping) fputs(line, out);
        }
        fclose(f);
    }
    fprintf(out, "[%s]\n", app);
    for (e = entries; *e; e += strlen(e) + 1) fprintf(out, "%s\n", e);
    fclose(out);
    f = fopen(path, "w");
    if (!f) { free(old); return 0; }
    fwrite(old, 1, oldlen, f);
    fclose(f);
    free(old);
    return 1;
}
