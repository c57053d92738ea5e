/*
 * Stand-in for the Windows kernel32 functions that the suite declares (Declare ... Lib "kernel32",
 * DllImport("kernel32")), built into libkernel32.so by stubs/win32/win32.targets and copied beside
 * every program: the private profile (ini) functions, GetProfileString, GetTempFileName,
 * GetDriveType and GetTickCount, working on this machine's files. Loading it sets the environment
 * variable tmp where it is missing (see set_tmp).
 *
 * Ini folder: a file name that is not a full path ("AldeTra.INI", "win.ini") is looked up in the
 * folder that the environment variable ALDETRA_INI_DIR names; unset or empty, in the folder of this
 * library, which the build puts beside the program. (Windows looks in the Windows folder.)
 * Backslashes in file names count as folder separators, and a file or folder name that differs only
 * in case from one on disk means that one, as on Windows.
 *
 * Mono hands the "A" functions their strings in UTF-8; the counts given back are characters as the
 * caller's string counts them, and nSize is the buffer's size in bytes. (Mono copies a VB ByVal
 * String back after the call as that many bytes as the string had characters: an argument with
 * umlauts comes back shortened, and Nothing throws; nothing on this side can change that.)
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <sys/stat.h>
#include <sys/vfs.h>
#include <time.h>
#include <unistd.h>

#define INI_DIR_VARIABLE "ALDETRA_INI_DIR"

/* ---- file names ---------------------------------------------------------------------------- */

/* The folder of this library, for bare ini names when ALDETRA_INI_DIR is not set. */
static char *library_folder(void)
{
    Dl_info info;
    char *folder, *slash;
    if (!dladdr((void *)library_folder, &info) || !info.dli_fname || info.dli_fname[0] != '/')
        return strdup(".");
    folder = strdup(info.dli_fname);
    slash = strrchr(folder, '/');
    if (slash == folder)
        slash[1] = 0;
    else
        *slash = 0;
    return folder;
}

/* Gives each component of an absolute path the spelling it has on disk when only its case differs. */
static void match_case_on_disk(char *path)
{
    char *component = path + 1;
    while (*component) {
        char *end = strchr(component, '/');
        char saved = 0;
        struct stat st;
        if (end) { saved = *end; *end = 0; }
        if (stat(path, &st) != 0) {
            DIR *dir;
            struct dirent *entry;
            int found = 0;
            component[-1] = 0;
            dir = opendir(component - 1 == path ? "/" : path);
            component[-1] = '/';
            while (dir && (entry = readdir(dir)) != NULL) {
                if (strcasecmp(entry->d_name, component) == 0) {
                    memcpy(component, entry->d_name, strlen(component));
                    found = 1;
                    break;
                }
            }
            if (dir) closedir(dir);
            if (!found) { if (end) *end = saved; return; }
        }
        if (!end) return;
        *end = saved;
        component = end + 1;
    }
}

/* Turns a Windows file name into a path of this machine; bare names go to the ini folder. */
static char *file_path(const char *name, int bare_to_ini_folder)
{
    size_t length = strlen(name), i;
    char *path, *folder = NULL;
    if (bare_to_ini_folder && name[0] != '/' && name[0] != '\\') {
        const char *variable = getenv(INI_DIR_VARIABLE);
        folder = variable && *variable ? strdup(variable) : library_folder();
    }
    path = malloc((folder ? strlen(folder) + 1 : 0) + length + 1);
    path[0] = 0;
    if (folder) {
        strcpy(path, folder);
        if (path[0] && path[strlen(path) - 1] != '/' && path[strlen(path) - 1] != '\\')
            strcat(path, "/");
        free(folder);
    }
    strcat(path, name);
    for (i = 0; path[i]; i++)
        if (path[i] == '\\') path[i] = '/';
    if (path[0] == '/')
        match_case_on_disk(path);
    return path;
}

/* ---- counting and copying into the caller's buffer ----------------------------------------- */

/* Characters of UTF-8 text as a .NET string counts them (a 4-byte sequence is two). */
static int characters(const char *text, size_t bytes)
{
    int count = 0;
    size_t i;
    for (i = 0; i < bytes; i++) {
        unsigned char b = (unsigned char)text[i];
        if ((b & 0xC0) != 0x80) count++;
        if (b >= 0xF0) count++;
    }
    return count;
}

/* The longest start of text within room bytes that does not split a character. */
static size_t cut(const char *text, size_t length, size_t room)
{
    if (length <= room) return length;
    while (room > 0 && ((unsigned char)text[room] & 0xC0) == 0x80) room--;
    return room;
}

/* One string and its NUL; a value longer than the buffer comes back cut (Windows: nSize - 1). */
static int put_string(char *buffer, int size, const char *text, size_t length)
{
    if (!buffer || size <= 0) return 0;
    length = cut(text, length, (size_t)size - 1);
    memcpy(buffer, text, length);
    buffer[length] = 0;
    return characters(buffer, length);
}

/* A list of NUL-ended strings, growing as entries are added, closed by a second NUL. */
typedef struct { char *text; size_t length, capacity; } list_t;

static void list_add(list_t *list, const char *a, size_t a_length, const char *b, size_t b_length)
{
    size_t need = list->length + a_length + b_length + 2;
    if (need > list->capacity) {
        list->capacity = need * 2;
        list->text = realloc(list->text, list->capacity);
    }
    memcpy(list->text + list->length, a, a_length);
    memcpy(list->text + list->length + a_length, b, b_length);
    list->length += a_length + b_length;
    list->text[list->length++] = 0;
}

/* Copies the list with its closing NUL; a list longer than the buffer is cut and closed by two
 * NULs, and the count is then nSize - 2, as Windows does. */
static int put_list(char *buffer, int size, list_t *list)
{
    size_t length = list->length;
    if (!buffer || size <= 0) { free(list->text); return 0; }
    if (size == 1) { buffer[0] = 0; free(list->text); return 0; }
    if (length + 1 > (size_t)size) {
        length = cut(list->text, length, (size_t)size - 2);
        memcpy(buffer, list->text, length);
        buffer[length] = 0;
        buffer[length + 1] = 0;
    } else {
        if (length) memcpy(buffer, list->text, length);
        buffer[length] = 0;
        if (length == 0) buffer[1] = 0;
    }
    free(list->text);
    return length ? characters(buffer, length) : 0;
}

/* ---- the ini file ------------------------------------------------------------------------- */

enum { LINE_OTHER, LINE_SECTION, LINE_KEY };

typedef struct {
    const char *start;              /* the line without its line break */
    size_t length, with_break;
    int kind;
    const char *name, *value;       /* section name or key; the value after '=' (NULL: no '=') */
    size_t name_length, value_length;
} line_t;

typedef struct {
    char *text;
    size_t size;
    line_t *lines;
    size_t count;
    const char *line_break;         /* the file's own: "\r\n" or "\n" */
} ini_t;

static void trim(const char **text, size_t *length)
{
    while (*length && isblank((unsigned char)**text)) { (*text)++; (*length)--; }
    while (*length && isblank((unsigned char)(*text)[*length - 1])) (*length)--;
}

static void parse(ini_t *ini)
{
    size_t position = 0, capacity = 16;
    const char *first_break = memchr(ini->text, '\n', ini->size);
    ini->line_break = !first_break || (first_break > ini->text && first_break[-1] == '\r')
        ? "\r\n" : "\n";
    ini->count = 0;
    ini->lines = malloc(capacity * sizeof(line_t));
    while (position < ini->size) {
        line_t line;
        const char *end = memchr(ini->text + position, '\n', ini->size - position);
        const char *text;
        size_t length;
        memset(&line, 0, sizeof line);
        line.start = ini->text + position;
        line.with_break = end ? (size_t)(end - line.start) + 1 : ini->size - position;
        line.length = end ? (size_t)(end - line.start) : line.with_break;
        if (line.length && line.start[line.length - 1] == '\r') line.length--;
        position += line.with_break;
        text = line.start;
        length = line.length;
        trim(&text, &length);
        if (length && text[0] == '[') {
            const char *close = memchr(text, ']', length);
            line.kind = LINE_SECTION;
            line.name = text + 1;
            line.name_length = close ? (size_t)(close - text) - 1 : length - 1;
            trim(&line.name, &line.name_length);
        } else if (length && text[0] != ';') {
            const char *equals = memchr(text, '=', length);
            line.kind = LINE_KEY;
            line.name = text;
            line.name_length = equals ? (size_t)(equals - text) : length;
            trim(&line.name, &line.name_length);
            if (equals) {
                line.value = equals + 1;
                line.value_length = length - (size_t)(equals - text) - 1;
                trim(&line.value, &line.value_length);
            }
        }
        if (ini->count == capacity) {
            capacity *= 2;
            ini->lines = realloc(ini->lines, capacity * sizeof(line_t));
        }
        ini->lines[ini->count++] = line;
    }
}

static void read_all(int descriptor, ini_t *ini)
{
    size_t capacity = 4096;
    ssize_t got;
    ini->text = malloc(capacity);
    ini->size = 0;
    if (descriptor >= 0) {
        while ((got = read(descriptor, ini->text + ini->size, capacity - ini->size)) > 0) {
            ini->size += (size_t)got;
            if (ini->size == capacity) {
                capacity *= 2;
                ini->text = realloc(ini->text, capacity);
            }
        }
    }
    parse(ini);
}

/* Reads the file under a shared lock; a file that is missing reads as an empty one. */
static void load(const char *file_name, ini_t *ini)
{
    char *path = file_path(file_name ? file_name : "", 1);
    int descriptor = open(path, O_RDONLY);
    free(path);
    if (descriptor >= 0) flock(descriptor, LOCK_SH);
    read_all(descriptor, ini);
    if (descriptor >= 0) close(descriptor);
}

static void release(ini_t *ini)
{
    free(ini->lines);
    free(ini->text);
}

/* Folds ASCII and the Latin-1 letters (UTF-8 C3 80..9E and C3 A0..BE, such as Ä and ä) to one case. */
static unsigned char fold(const char *text, size_t i)
{
    unsigned char b = (unsigned char)text[i];
    if (i > 0 && (unsigned char)text[i - 1] == 0xC3 && b >= 0xA0 && b <= 0xBE && b != 0xB7) return b - 0x20;
    return (unsigned char)tolower(b);
}

/* Section and key names match without regard to case or surrounding blanks, as on Windows. */
static int same_name(const line_t *line, const char *name)
{
    size_t length = strlen(name), i;
    trim(&name, &length);
    if (length != line->name_length) return 0;
    for (i = 0; i < length; i++)
        if (fold(line->name, i) != fold(name, i)) return 0;
    return 1;
}

/* The index of the first key line in the first section of that name, or -1. */
static long find_key(const ini_t *ini, const char *section, const char *key)
{
    size_t i;
    int inside = 0;
    for (i = 0; i < ini->count; i++) {
        const line_t *line = &ini->lines[i];
        if (line->kind == LINE_SECTION) inside = same_name(line, section);
        else if (inside && line->kind == LINE_KEY && same_name(line, key)) return (long)i;
    }
    return -1;
}

static int read_value(const char *section, const char *key, const char *fallback,
                      char *buffer, int size, const char *file_name)
{
    ini_t ini;
    list_t list = { NULL, 0, 0 };
    size_t i;
    int inside = 0, result;
    load(file_name, &ini);
    if (!section || !key) {
        /* No section: every section name. No key: every key of the section. */
        for (i = 0; i < ini.count; i++) {
            const line_t *line = &ini.lines[i];
            if (line->kind == LINE_SECTION) {
                inside = section && same_name(line, section);
                if (!section) list_add(&list, line->name, line->name_length, "", 0);
            } else if (inside && line->kind == LINE_KEY) {
                list_add(&list, line->name, line->name_length, "", 0);
            }
        }
        release(&ini);
        return put_list(buffer, size, &list);
    }
    {
        long found = find_key(&ini, section, key);
        if (found >= 0) {
            const line_t *line = &ini.lines[found];
            const char *value = line->value ? line->value : "";
            size_t length = line->value ? line->value_length : 0;
            /* A value in single or double quotes comes back without them. */
            if (length >= 2 && (value[0] == '"' || value[0] == '\'') && value[length - 1] == value[0]) {
                value++;
                length -= 2;
            }
            result = put_string(buffer, size, value, length);
        } else {
            /* The default loses its trailing blanks. */
            size_t length = fallback ? strlen(fallback) : 0;
            while (length && fallback[length - 1] == ' ') length--;
            result = put_string(buffer, size, fallback ? fallback : "", length);
        }
    }
    release(&ini);
    return result;
}

int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                             char *lpReturnedString, int nSize, const char *lpFileName)
{
    return read_value(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName);
}

int GetProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                      char *lpReturnedString, int nSize)
{
    return read_value(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, "win.ini");
}

/* Every "key=value" line of the section (comments left out). */
int GetPrivateProfileSectionA(const char *lpAppName, char *lpReturnedString, int nSize,
                              const char *lpFileName)
{
    ini_t ini;
    list_t list = { NULL, 0, 0 };
    size_t i;
    int inside = 0;
    load(lpFileName, &ini);
    for (i = 0; i < ini.count; i++) {
        const line_t *line = &ini.lines[i];
        if (line->kind == LINE_SECTION) {
            inside = lpAppName && same_name(line, lpAppName);
        } else if (inside && line->kind == LINE_KEY) {
            const char *end = line->value ? line->value + line->value_length : line->name + line->name_length;
            list_add(&list, line->name, (size_t)(end - line->name), "", 0);
        }
    }
    release(&ini);
    return put_list(lpReturnedString, nSize, &list);
}

int GetPrivateProfileSectionNamesA(char *lpszReturnBuffer, int nSize, const char *lpFileName)
{
    return read_value(NULL, NULL, NULL, lpszReturnBuffer, nSize, lpFileName);
}

/* Sets a value; a NULL value deletes the key, a NULL key the whole section. Nonzero on success. */
int WritePrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpString,
                               const char *lpFileName)
{
    char *path, *out;
    int descriptor, inside = 0, done = 0, ok = 1;
    size_t i, length = 0, out_capacity;
    long found = -1, insert_after = -1;
    ini_t ini;
    const char *line_break;

    if (!lpAppName) return lpKeyName || lpString ? 0 : 1; /* all NULL: flush; nothing is cached */
    path = file_path(lpFileName ? lpFileName : "", 1);
    descriptor = open(path, O_RDWR);
    if (descriptor < 0 && errno == ENOENT && !(lpKeyName && lpString)) {
        free(path);
        return 1;                                       /* nothing to delete */
    }
    if (descriptor < 0 && errno == ENOENT)
        descriptor = open(path, O_RDWR | O_CREAT, 0666);
    free(path);
    if (descriptor < 0) return 0;
    flock(descriptor, LOCK_EX);
    read_all(descriptor, &ini);
    line_break = ini.line_break;

    out_capacity = ini.size + strlen(lpAppName) + (lpKeyName ? strlen(lpKeyName) : 0)
                 + (lpString ? strlen(lpString) : 0) + 16;
    out = malloc(out_capacity);

    if (lpKeyName && lpString) {
        found = find_key(&ini, lpAppName, lpKeyName);
        if (found < 0) {
            /* A new key goes after the last key line of the section (or after its header). */
            for (i = 0; i < ini.count; i++) {
                const line_t *line = &ini.lines[i];
                if (line->kind == LINE_SECTION) {
                    if (inside) break;
                    inside = same_name(line, lpAppName);
                    if (inside) insert_after = (long)i;
                } else if (inside && line->kind == LINE_KEY) {
                    insert_after = (long)i;
                }
            }
        }
    }

#define APPEND(text, count) do { memcpy(out + length, (text), (count)); length += (count); } while (0)
#define APPEND_TRIMMED(text) \
    do { const char *t_ = (text); size_t n_ = strlen(t_); trim(&t_, &n_); APPEND(t_, n_); } while (0)
    inside = 0;
    for (i = 0; i < ini.count; i++) {
        const line_t *line = &ini.lines[i];
        if (line->kind == LINE_SECTION) inside = same_name(line, lpAppName);
        if (inside && !lpKeyName) continue;                                   /* delete section */
        if (inside && !lpString && line->kind == LINE_KEY && same_name(line, lpKeyName)) continue;
        if ((long)i == found) {                                               /* replace value */
            APPEND(line->start, (size_t)(line->name - line->start) + line->name_length);
            APPEND("=", 1);
            APPEND(lpString, strlen(lpString));
            APPEND(line->start + line->length, line->with_break - line->length);
            if (line->with_break == line->length) APPEND(line_break, strlen(line_break));
            done = 1;
            continue;
        }
        APPEND(line->start, line->with_break);
        if ((long)i == insert_after) {
            if (line->with_break == line->length) APPEND(line_break, strlen(line_break));
            APPEND_TRIMMED(lpKeyName);
            APPEND("=", 1);
            APPEND(lpString, strlen(lpString));
            APPEND(line_break, strlen(line_break));
            done = 1;
        }
    }
    if (lpKeyName && lpString && !done) {                                    /* new section */
        if (length && out[length - 1] != '\n') APPEND(line_break, strlen(line_break));
        APPEND("[", 1);
        APPEND_TRIMMED(lpAppName);
        APPEND("]", 1);
        APPEND(line_break, strlen(line_break));
        APPEND_TRIMMED(lpKeyName);
        APPEND("=", 1);
        APPEND(lpString, strlen(lpString));
        APPEND(line_break, strlen(line_break));
    }
#undef APPEND_TRIMMED
#undef APPEND

    if (length != ini.size || memcmp(out, ini.text, length) != 0) {
        size_t written = 0;
        if (lseek(descriptor, 0, SEEK_SET) != 0) ok = 0;
        while (ok && written < length) {
            ssize_t n = write(descriptor, out + written, length - written);
            if (n <= 0) ok = 0; else written += (size_t)n;
        }
        if (ok && ftruncate(descriptor, (off_t)length) != 0) ok = 0;
    }
    free(out);
    release(&ini);
    close(descriptor);
    return ok;
}

/* ---- other kernel32 functions ------------------------------------------------------------- */

static const char *temp_folder(void)
{
    const char *temp = getenv("TMPDIR");
    return temp && *temp ? temp : "/tmp";
}

/* Windows always has TMP, and its environment names ignore case, so the code's Environ("tmp") finds
 * the temp folder. Here "tmp" is set when this library loads, where it is missing. */
__attribute__((constructor)) static void set_tmp(void)
{
    if (!getenv("tmp")) setenv("tmp", temp_folder(), 0);
}

/* Every caller hands in a 255-character buffer (Windows asks for MAX_PATH, 260). */
#define TEMP_NAME_ROOM 255

/* Makes "<path>/<first 3 of prefix><hex>.tmp", as Windows names it; with uUnique 0 it finds a free number and creates the
 * empty file. Returns the number, 0 on failure. An empty path means the temp folder. */
unsigned int GetTempFileNameA(const char *lpPathName, const char *lpPrefixString, unsigned int uUnique,
                              char *lpTempFileName)
{
    char *folder, name[TEMP_NAME_ROOM + 32];
    char prefix[4] = { 0 };
    unsigned int number, tries;
    if (lpPathName && *lpPathName) {
        folder = file_path(lpPathName, 0);
    } else {
        folder = strdup(temp_folder());
    }
    if (strlen(folder) > TEMP_NAME_ROOM) { free(folder); return 0; }
    if (lpPrefixString) strncpy(prefix, lpPrefixString, 3);
    number = uUnique ? uUnique & 0xFFFF : (unsigned int)(time(NULL) ^ getpid()) & 0xFFFF;
    for (tries = 0; tries < 0x10000; tries++) {
        if (number == 0) number = 1;
        snprintf(name, sizeof name, "%s%s%s%X.tmp", folder,
                 folder[0] && folder[strlen(folder) - 1] == '/' ? "" : "/", prefix, number);
        if (strlen(name) >= TEMP_NAME_ROOM) { free(folder); return 0; }
        if (uUnique) break;
        {
            int descriptor = open(name, O_WRONLY | O_CREAT | O_EXCL, 0666);
            if (descriptor >= 0) { close(descriptor); break; }
            if (errno != EEXIST) { free(folder); return 0; }
        }
        number = (number + 1) & 0xFFFF;
    }
    free(folder);
    if (tries == 0x10000) return 0;
    if (lpTempFileName) strcpy(lpTempFileName, name);
    return uUnique ? uUnique : number;
}

/* DRIVE_NO_ROOT_DIR 1, DRIVE_FIXED 3, DRIVE_REMOTE 4, DRIVE_CDROM 5, DRIVE_RAMDISK 6: from the file
 * system that holds the path. */
unsigned int GetDriveTypeA(const char *lpRootPathName)
{
    struct statfs info;
    char *path = file_path(lpRootPathName ? lpRootPathName : ".", 0);
    int result = statfs(path, &info);
    free(path);
    if (result != 0) return 1;
    switch ((unsigned long)info.f_type) {
    case 0x6969UL: case 0x517BUL: case 0xFF534D42UL: case 0xFE534D42UL: return 4;  /* NFS, SMB, CIFS */
    case 0x9660UL: return 5;
    case 0x01021994UL: case 0x858458F6UL: return 6;                                 /* tmpfs, ramfs */
    default: return 3;
    }
}

/* Milliseconds since the system started, wrapping after 49.7 days as a DWORD does. */
unsigned long GetTickCount(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (unsigned long)((uint64_t)now.tv_sec * 1000u + (uint64_t)now.tv_nsec / 1000000u) & 0xFFFFFFFFUL;
}
