/*
 * Stand-in for the Windows DLLs that 008 Utility calls through DllImport (kernel32, user32,
 * advapi32), built with gcc into libkernel32.so; win32stub.targets links libuser32.so and
 * libadvapi32.so to the same file, so Mono finds each name and all share one copy, and maps
 * "kernel32.dll" to it for 008's assembly (Mono's own config sends that name into the runtime).
 *  - INI: GetPrivateProfileStringA / WritePrivateProfileStringA work on the real file as Windows
 *    does (section and key match ignoring case, default when missing, length returned).
 *  - GetShortPathNameA: this file system has no short names; an existing path comes back as given.
 *  - GetCurrentProcess, GetPriorityClass / SetPriorityClass: the priority class of this process,
 *    for real, as the nice value of all its threads.
 *  - SetLocalTime, OpenProcessToken, LookupPrivilegeValueA, AdjustTokenPrivileges, ExitWindowsEx:
 *    setting the clock and shutting down belong to the operating system; these record what was
 *    asked (one line to the file named by $WIN32STUB_LOG, else stderr) and change nothing.
 * Paths take '\' as '/', and a name that doesn't exist is matched ignoring case (as MONO_IOMAP=all).
 * Failures set errno to the Windows error code, which Marshal.GetLastWin32Error reads.
 */
#include <ctype.h>
#include <dirent.h>
#include <errno.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/resource.h>
#include <sys/stat.h>
#include <unistd.h>

typedef int BOOL;
typedef void *HANDLE;

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
#define ERROR_PROCESS_MODE_ALREADY_BACKGROUND 402
#define ERROR_PROCESS_MODE_NOT_BACKGROUND 403
#define ERROR_NO_SUCH_PRIVILEGE 1313
#define ERROR_PRIVILEGE_NOT_HELD 1314

#define CURRENT_PROCESS ((HANDLE)(intptr_t)-1)

/* ---- record of what was asked ---- */

static void record(const char *fmt, ...)
{
	const char *path = getenv("WIN32STUB_LOG");
	FILE *f = (path && *path) ? fopen(path, "a") : NULL;
	va_list ap;
	va_start(ap, fmt);
	vfprintf(f ? f : stderr, fmt, ap);
	va_end(ap);
	fputc('\n', f ? f : stderr);
	if (f) fclose(f);
}

/* ---- paths ---- */

/* Windows path -> this machine's: '\' becomes '/', each missing part is matched ignoring case. */
static void map_path(const char *in, char *out, size_t size)
{
	char buf[4096], *part, *save;
	snprintf(buf, sizeof buf, "%s", in);
	for (char *c = buf; *c; c++)
		if (*c == '\\') *c = '/';
	snprintf(out, size, "%s", buf[0] == '/' ? "/" : "");
	for (part = strtok_r(buf, "/", &save); part; part = strtok_r(NULL, "/", &save)) {
		size_t n = strlen(out);
		const char *sep = n && out[n - 1] != '/' ? "/" : "";
		struct stat st;
		snprintf(out + n, size - n, "%s%s", sep, part);
		if (stat(out, &st) != 0) {
			DIR *d;
			struct dirent *de;
			out[n] = 0;
			d = opendir(n ? out : ".");
			while (d && (de = readdir(d)) != NULL)
				if (strcasecmp(de->d_name, part) == 0) { part = de->d_name; break; }
			snprintf(out + n, size - n, "%s%s", sep, part);
			if (d) closedir(d);
		}
	}
}

/* ---- INI files ---- */

typedef struct { char **line; int count; int crlf; } ini_t;

static int ini_load(const char *path, ini_t *ini)
{
	FILE *f = fopen(path, "rb");
	char *data, *p;
	long size;
	ini->line = NULL; ini->count = 0; ini->crlf = 1;
	if (f == NULL) return 0;
	fseek(f, 0, SEEK_END);
	size = ftell(f);
	fseek(f, 0, SEEK_SET);
	data = malloc(size + 1);
	size = (long)fread(data, 1, size, f);
	fclose(f);
	data[size] = 0;
	ini->crlf = size == 0 || strstr(data, "\r\n") != NULL;
	ini->line = malloc(sizeof(char *) * (size + 2));
	for (p = data; *p || p == data; ) {
		char *e = strchr(p, '\n');
		size_t len = e ? (size_t)(e - p) : strlen(p);
		if (!e && len == 0) break;
		if (len && p[len - 1] == '\r') len--;
		ini->line[ini->count] = malloc(len + 1);
		memcpy(ini->line[ini->count], p, len);
		ini->line[ini->count++][len] = 0;
		if (!e) break;
		p = e + 1;
	}
	free(data);
	return 1;
}

static void ini_free(ini_t *ini)
{
	for (int i = 0; i < ini->count; i++) free(ini->line[i]);
	free(ini->line);
}

/* Trims blanks on both ends, in place. */
static char *trim(char *s)
{
	char *e;
	while (isspace((unsigned char)*s)) s++;
	e = s + strlen(s);
	while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
	return s;
}

/* Section header: name into buf, trimmed; 0 when the line isn't one. */
static int ini_section(const char *line, char *buf, size_t size)
{
	char tmp[4096], *s, *e;
	snprintf(tmp, sizeof tmp, "%s", line);
	s = trim(tmp);
	if (*s != '[' || (e = strrchr(s, ']')) == NULL) return 0;
	*e = 0;
	snprintf(buf, size, "%s", trim(s + 1));
	return 1;
}

/* Key line: name and value (NULL without '='), trimmed; 0 for blank and ';' comment lines. */
static int ini_key(const char *line, char *name, size_t nsize, char *value, size_t vsize, int *hasvalue)
{
	char *tmp = strdup(line), *s = trim(tmp), *eq;
	if (*s == 0 || *s == ';' || *s == '[') { free(tmp); return 0; }
	eq = strchr(s, '=');
	*hasvalue = eq != NULL;
	if (eq) *eq = 0;
	snprintf(name, nsize, "%s", trim(s));
	if (value) snprintf(value, vsize, "%s", eq ? trim(eq + 1) : "");
	free(tmp);
	return 1;
}

/* Copies src into buf of size chars with its terminating 0, as far as it fits; returns chars copied. */
static int copy_out(char *buf, int size, const char *src)
{
	int len = (int)strlen(src);
	if (size <= 0) return 0;
	if (len > size - 1) len = size - 1;
	memcpy(buf, src, len);
	buf[len] = 0;
	return len;
}

/* Appends one name of a 0-separated list ending in a double 0; returns 0 once the buffer is full. */
static int list_add(char *buf, int size, int *used, const char *name)
{
	int len = (int)strlen(name);
	if (*used + len + 2 > size) {
		int room = size - 2 - *used;
		if (room > 0) { memcpy(buf + *used, name, room); *used += room; }
		buf[*used] = 0;
		buf[*used + 1] = 0;
		*used = size - 2;
		return 0;
	}
	memcpy(buf + *used, name, len + 1);
	*used += len + 1;
	buf[*used] = 0;
	return 1;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
	char *buf, int size, const char *file)
{
	char path[4096], sec[4096], name[4096], value[65536], defv[65536];
	int in = 0, found = 0, used = 0, hasvalue;
	ini_t ini;
	if (buf == NULL || size <= 0) return 0;
	snprintf(defv, sizeof defv, "%s", def ? def : "");
	for (char *e = defv + strlen(defv); e > defv && e[-1] == ' '; ) *--e = 0;
	map_path(file ? file : "", path, sizeof path);
	if (!ini_load(path, &ini)) {
		errno = ERROR_FILE_NOT_FOUND;
		if (app == NULL || key == NULL) { buf[0] = 0; if (size > 1) buf[1] = 0; return 0; }
		return copy_out(buf, size, defv);
	}
	if (app != NULL && key != NULL && *key == 0) { ini_free(&ini); return copy_out(buf, size, defv); }
	buf[0] = 0;
	if (size > 1) buf[1] = 0;
	for (int i = 0; i < ini.count && !found; i++) {
		if (ini_section(ini.line[i], sec, sizeof sec)) {
			in = app != NULL && strcasecmp(sec, app) == 0;
			if (app == NULL && !list_add(buf, size, &used, sec)) found = 1;
			continue;
		}
		if (!in || !ini_key(ini.line[i], name, sizeof name, value, sizeof value, &hasvalue)) continue;
		if (key == NULL) {
			if (!list_add(buf, size, &used, name)) found = 1;
		} else if (strcasecmp(name, key) == 0 && hasvalue) {
			size_t len = strlen(value);
			/* A value in matching quotes comes back without them. */
			if (len > 1 && (value[0] == '"' || value[0] == '\'') && value[len - 1] == value[0]) {
				value[len - 1] = 0;
				memmove(value, value + 1, len - 1);
			}
			ini_free(&ini);
			return copy_out(buf, size, value);
		}
	}
	ini_free(&ini);
	if (app == NULL || key == NULL) return used;
	return copy_out(buf, size, defv);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
	char path[4096], sec[4096], name[4096], line[65536];
	int start = -1, end, keyline = -1, hasvalue, changed = 1;
	ini_t ini;
	FILE *f;
	if (app == NULL) return 1;	/* flushes the cache: nothing is cached here */
	if (file == NULL) { errno = ERROR_INVALID_PARAMETER; return 0; }
	map_path(file, path, sizeof path);
	ini_load(path, &ini);
	for (int i = 0; i < ini.count; i++)
		if (ini_section(ini.line[i], sec, sizeof sec) && strcasecmp(sec, app) == 0) { start = i; break; }
	end = start < 0 ? ini.count : start + 1;
	while (start >= 0 && end < ini.count && !ini_section(ini.line[end], sec, sizeof sec)) end++;
	for (int i = start + 1; start >= 0 && i < end && key != NULL; i++)
		if (ini_key(ini.line[i], name, sizeof name, NULL, 0, &hasvalue) && strcasecmp(name, key) == 0) { keyline = i; break; }
	if (str != NULL)
		while (isspace((unsigned char)*str)) str++;
	if (key == NULL) {
		/* Deletes the whole section. */
		if (start < 0) changed = 0;
		else {
			for (int i = start; i < end; i++) free(ini.line[i]);
			memmove(ini.line + start, ini.line + end, sizeof(char *) * (ini.count - end));
			ini.count -= end - start;
		}
	} else if (str == NULL) {
		/* Deletes the key. */
		if (keyline < 0) changed = 0;
		else {
			free(ini.line[keyline]);
			memmove(ini.line + keyline, ini.line + keyline + 1, sizeof(char *) * (ini.count - keyline - 1));
			ini.count--;
		}
	} else if (keyline >= 0) {
		/* Changes the value; the key keeps its spelling. */
		ini_key(ini.line[keyline], name, sizeof name, NULL, 0, &hasvalue);
		snprintf(line, sizeof line, "%s=%s", name, str);
		changed = strcmp(line, ini.line[keyline]) != 0;
		free(ini.line[keyline]);
		ini.line[keyline] = strdup(line);
	} else {
		/* Adds the key after the section's last line that isn't blank, or a new section at the end. */
		int at;
		ini.line = realloc(ini.line, sizeof(char *) * (ini.count + 2));
		if (start < 0) {
			snprintf(line, sizeof line, "[%s]", app);
			ini.line[ini.count++] = strdup(line);
			at = ini.count;
		} else {
			at = end;
			while (at > start + 1 && *trim(strcpy(line, ini.line[at - 1])) == 0) at--;
		}
		snprintf(line, sizeof line, "%s=%s", key, str);
		memmove(ini.line + at + 1, ini.line + at, sizeof(char *) * (ini.count - at));
		ini.line[at] = strdup(line);
		ini.count++;
	}
	if (changed) {
		f = fopen(path, "wb");
		if (f == NULL) {
			int err = errno;
			ini_free(&ini);
			errno = err == ENOENT ? 3 /* ERROR_PATH_NOT_FOUND */ : ERROR_ACCESS_DENIED;
			return 0;
		}
		for (int i = 0; i < ini.count; i++)
			fprintf(f, "%s%s", ini.line[i], ini.crlf ? "\r\n" : "\n");
		fclose(f);
	}
	ini_free(&ini);
	return 1;
}

/* ---- file names ---- */

unsigned int GetShortPathNameA(const char *longpath, char *shortpath, unsigned int size)
{
	char path[4096];
	struct stat st;
	unsigned int len;
	if (longpath == NULL) { errno = ERROR_INVALID_PARAMETER; return 0; }
	map_path(longpath, path, sizeof path);
	if (stat(path, &st) != 0) { errno = ERROR_FILE_NOT_FOUND; return 0; }
	len = (unsigned int)strlen(longpath);
	if (shortpath == NULL || size < len + 1) return len + 1;	/* the size it needs */
	memcpy(shortpath, longpath, len + 1);
	return len;
}

/* ---- this process's priority class ---- */

#define IDLE_PRIORITY_CLASS 0x40
#define BELOW_NORMAL_PRIORITY_CLASS 0x4000
#define NORMAL_PRIORITY_CLASS 0x20
#define ABOVE_NORMAL_PRIORITY_CLASS 0x8000
#define HIGH_PRIORITY_CLASS 0x80
#define REALTIME_PRIORITY_CLASS 0x100
#define PROCESS_MODE_BACKGROUND_BEGIN 0x100000
#define PROCESS_MODE_BACKGROUND_END 0x200000

static const struct { unsigned int cls; int nice; } classes[] = {
	{ IDLE_PRIORITY_CLASS, 19 }, { BELOW_NORMAL_PRIORITY_CLASS, 10 }, { NORMAL_PRIORITY_CLASS, 0 },
	{ ABOVE_NORMAL_PRIORITY_CLASS, -5 }, { HIGH_PRIORITY_CLASS, -10 }, { REALTIME_PRIORITY_CLASS, -20 },
};
static int background_nice = 1000;	/* nice before PROCESS_MODE_BACKGROUND_BEGIN, 1000 when not in it */

HANDLE GetCurrentProcess(void)
{
	return CURRENT_PROCESS;
}

/* The pseudo handle, or the handle Mono gives for Process.GetCurrentProcess(): this process. */
static int is_self(HANDLE h)
{
	return h == CURRENT_PROCESS || h != NULL;
}

/* Sets the nice value of every thread of this process; 0 on failure. */
static int set_nice(int nice)
{
	DIR *d = opendir("/proc/self/task");
	struct dirent *de;
	int ok = 1;
	if (d == NULL) return setpriority(PRIO_PROCESS, 0, nice) == 0;
	while ((de = readdir(d)) != NULL)
		if (de->d_name[0] != '.' && setpriority(PRIO_PROCESS, atoi(de->d_name), nice) != 0 && errno != ESRCH)
			ok = 0;
	closedir(d);
	return ok;
}

static unsigned int class_of(int nice)
{
	if (nice >= 15) return IDLE_PRIORITY_CLASS;
	if (nice >= 5) return BELOW_NORMAL_PRIORITY_CLASS;
	if (nice >= -2) return NORMAL_PRIORITY_CLASS;
	if (nice >= -7) return ABOVE_NORMAL_PRIORITY_CLASS;
	if (nice >= -15) return HIGH_PRIORITY_CLASS;
	return REALTIME_PRIORITY_CLASS;
}

unsigned int GetPriorityClass(HANDLE process)
{
	int nice;
	if (!is_self(process)) { errno = ERROR_INVALID_HANDLE; return 0; }
	if (background_nice != 1000) return class_of(background_nice);
	errno = 0;
	nice = getpriority(PRIO_PROCESS, getpid());
	if (nice == -1 && errno != 0) { errno = ERROR_ACCESS_DENIED; return 0; }
	return class_of(nice);
}

BOOL SetPriorityClass(HANDLE process, unsigned int cls)
{
	if (!is_self(process)) { errno = ERROR_INVALID_HANDLE; return 0; }
	if (cls == PROCESS_MODE_BACKGROUND_BEGIN) {
		if (background_nice != 1000) { errno = ERROR_PROCESS_MODE_ALREADY_BACKGROUND; return 0; }
		background_nice = getpriority(PRIO_PROCESS, getpid());
		set_nice(19);
		return 1;
	}
	if (cls == PROCESS_MODE_BACKGROUND_END) {
		if (background_nice == 1000) { errno = ERROR_PROCESS_MODE_NOT_BACKGROUND; return 0; }
		set_nice(background_nice);
		background_nice = 1000;
		return 1;
	}
	for (size_t i = 0; i < sizeof classes / sizeof classes[0]; i++)
		if (classes[i].cls == cls) {
			/* Without the right to raise it, realtime falls back to high, as on Windows. */
			if (set_nice(classes[i].nice) || (cls == REALTIME_PRIORITY_CLASS && set_nice(-10)))
				return 1;
			errno = ERROR_ACCESS_DENIED;
			return 0;
		}
	errno = ERROR_INVALID_PARAMETER;
	return 0;
}

/* ---- clock ---- */

typedef struct {
	unsigned short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

BOOL SetLocalTime(const SYSTEMTIME *t)
{
	static const int days[] = { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
	int leap;
	if (t == NULL) { errno = ERROR_INVALID_PARAMETER; return 0; }
	leap = (t->wYear % 4 == 0 && t->wYear % 100 != 0) || t->wYear % 400 == 0;
	if (t->wYear < 1601 || t->wMonth < 1 || t->wMonth > 12 || t->wDay < 1
		|| t->wDay > days[t->wMonth - 1] + (t->wMonth == 2 && leap) || t->wHour > 23
		|| t->wMinute > 59 || t->wSecond > 59 || t->wMilliseconds > 999) {
		errno = ERROR_INVALID_PARAMETER;
		return 0;
	}
	record("SetLocalTime %04u-%02u-%02u %02u:%02u:%02u.%03u", t->wYear, t->wMonth, t->wDay,
		t->wHour, t->wMinute, t->wSecond, t->wMilliseconds);
	return 1;
}

/* ---- access token and shutdown ---- */

#define TOKEN_HANDLE ((HANDLE)(intptr_t)0x7e57)
#define SE_PRIVILEGE_ENABLED 2

static const struct { const char *name; int64_t luid; } privileges[] = {
	{ "SeSystemtimePrivilege", 12 }, { "SeShutdownPrivilege", 19 }, { "SeRemoteShutdownPrivilege", 24 },
};
static int shutdown_enabled;	/* SeShutdownPrivilege enabled in this process's token */

BOOL OpenProcessToken(HANDLE process, unsigned int access, HANDLE *token)
{
	if (!is_self(process) || token == NULL) { errno = ERROR_INVALID_HANDLE; return 0; }
	*token = TOKEN_HANDLE;
	return 1;
}

BOOL LookupPrivilegeValueA(const char *system, const char *name, int64_t *luid)
{
	for (size_t i = 0; name != NULL && i < sizeof privileges / sizeof privileges[0]; i++)
		if (strcasecmp(privileges[i].name, name) == 0) {
			*luid = privileges[i].luid;
			return 1;
		}
	errno = ERROR_NO_SUCH_PRIVILEGE;
	return 0;
}

#pragma pack(push, 1)
typedef struct { unsigned int count; struct { int64_t luid; unsigned int attr; } p[1]; } TOKEN_PRIVILEGES;
#pragma pack(pop)

BOOL AdjustTokenPrivileges(HANDLE token, BOOL disableAll, const TOKEN_PRIVILEGES *state,
	unsigned int len, void *previous, unsigned int *retlen)
{
	if (token != TOKEN_HANDLE) { errno = ERROR_INVALID_HANDLE; return 0; }
	if (disableAll) shutdown_enabled = 0;
	else if (state != NULL)
		for (unsigned int i = 0; i < state->count; i++) {
			const char *name = "?";
			for (size_t j = 0; j < sizeof privileges / sizeof privileges[0]; j++)
				if (privileges[j].luid == state->p[i].luid) name = privileges[j].name;
			if (state->p[i].luid == 19) shutdown_enabled = (state->p[i].attr & SE_PRIVILEGE_ENABLED) != 0;
			record("AdjustTokenPrivileges %s %s", name, (state->p[i].attr & SE_PRIVILEGE_ENABLED) ? "enabled" : "disabled");
		}
	errno = 0;
	return 1;
}

#define EWX_SHUTDOWN 0x1
#define EWX_REBOOT 0x2
#define EWX_FORCE 0x4
#define EWX_POWEROFF 0x8
#define EWX_FORCEIFHUNG 0x10

BOOL ExitWindowsEx(unsigned int flags, unsigned int reason)
{
	const char *what = (flags & EWX_POWEROFF) ? "poweroff" : (flags & EWX_REBOOT) ? "reboot"
		: (flags & EWX_SHUTDOWN) ? "shutdown" : "logoff";
	/* Shutting down or restarting needs SeShutdownPrivilege enabled first. */
	if ((flags & (EWX_SHUTDOWN | EWX_REBOOT | EWX_POWEROFF)) && !shutdown_enabled) {
		errno = ERROR_PRIVILEGE_NOT_HELD;
		return 0;
	}
	record("ExitWindowsEx %s%s%s reason=0x%x", what, (flags & EWX_FORCE) ? " force" : "",
		(flags & EWX_FORCEIFHUNG) ? " forceifhung" : "", reason);
	return 1;
}
