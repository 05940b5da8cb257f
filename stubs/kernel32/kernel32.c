/*
 * KERNEL32.DLL の代わり（スタブ）です。本物の Windows API ではありません。
 * 顧客検索ダイアログが Declare で呼ぶ INI ファイルの3つの関数だけを、UTF-8 の
 * [セクション] と キー=値 の行で行います。パスの '\' は Windows と同じく区切りとして扱います。
 * Mono の dllmap（PelnotraDialog.dll.config）で KERNEL32.DLL をこのライブラリに向けます。
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* '\' を '/' にしたパス */
static void unix_path(const char *file, char *path, size_t n)
{
    snprintf(path, n, "%s", file);
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
}

/* line が [app] の行なら 1、ほかのセクションの行なら 0、セクションの行でなければ -1 */
static int section_of(const char *line, const char *app)
{
    const char *end = strchr(line, ']');
    if (line[0] != '[' || !end) return -1;
    return (size_t)(end - line - 1) == strlen(app) && strncasecmp(line + 1, app, strlen(app)) == 0;
}

/* line が key=... の行なら値の先頭、そうでなければ NULL */
static const char *value_of(const char *line, const char *key)
{
    size_t len = strlen(key);
    return strncasecmp(line, key, len) == 0 && line[len] == '=' ? line + len + 1 : NULL;
}

/* [app] の key の値を value に写します。見つかれば 1 */
static int find_value(const char *app, const char *key, char *value, size_t n, const char *file)
{
    char path[4096], line[4096];
    int in_app = 0, found = 0;
    unix_path(file, path, sizeof path);
    FILE *fp = fopen(path, "r");
    if (!fp) return 0;
    while (!found && fgets(line, sizeof line, fp)) {
        line[strcspn(line, "\r\n")] = '\0';
        int s = section_of(line, app);
        const char *v;
        if (s >= 0) in_app = s;
        else if (in_app && (v = value_of(line, key))) found = snprintf(value, n, "%s", v) >= 0;
    }
    fclose(fp);
    return found;
}

int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    char path[4096], line[4096];
    char *buf = NULL;
    size_t size = 0;
    int in_app = 0, seen = 0, done = 0;
    unix_path(file, path, sizeof path);
    FILE *out = open_memstream(&buf, &size);
    FILE *fp = fopen(path, "r");
    while (fp && fgets(line, sizeof line, fp)) {
        line[strcspn(line, "\r\n")] = '\0';
        int s = section_of(line, app);
        if (s >= 0) {
            if (in_app && !done) done = fprintf(out, "%s=%s\n", key, value);
            in_app = s;
            seen |= s;
        } else if (in_app && !done && value_of(line, key)) {
            done = fprintf(out, "%s=%s\n", key, value);
            continue;
        }
        fprintf(out, "%s\n", line);
    }
    if (fp) fclose(fp);
    if (!done) {
        if (!seen) fprintf(out, "[%s]\n", app);
        fprintf(out, "%s=%s\n", key, value);
    }
    fclose(out);
    fp = fopen(path, "w");
    if (fp) {
        fwrite(buf, 1, size, fp);
        fclose(fp);
    }
    free(buf);
    return fp != NULL;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret, int size, const char *file)
{
    char value[4096];
    if (size <= 0) return 0;
    if (!find_value(app, key, value, sizeof value, file)) snprintf(value, sizeof value, "%s", def ? def : "");
    /* nSize - 1 バイトに切り詰めます。UTF-8 の文字の途中では切りません。 */
    size_t len = strlen(value);
    if (len > (size_t)size - 1) {
        len = size - 1;
        while (len > 0 && (value[len] & 0xC0) == 0x80) len--;
    }
    memcpy(ret, value, len);
    ret[len] = '\0';
    return (int)len;
}

int GetPrivateProfileInt(const char *app, const char *key, int def, const char *file)
{
    char value[4096];
    return find_value(app, key, value, sizeof value, file) ? atoi(value) : def;
}
