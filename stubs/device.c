/*
 * Stand-in for the device's native DLLs that the week planner calls through Declare: coredll
 * (GetUserDefaultLangID, CreateProcessW), telvotra.dll (GetSystemPowerStatusEx3) and
 * battsound_net.dll / battsound_net_en.dll (BattSound, BattSoundEN). Mono maps those names to this
 * library with the dllmap entries of each program's .exe.config. Only the functions that the
 * jobs reach are here.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

#define SUBLANG_DEFAULT 1

/* The language id of the locale in the environment: primary language plus SUBLANG_DEFAULT. */
int GetUserDefaultLangID(void)
{
    static const struct { const char *code; int primary; } languages[] = {
        {"ar", 0x01}, {"cs", 0x05}, {"da", 0x06}, {"de", 0x07}, {"el", 0x08}, {"en", 0x09},
        {"es", 0x0a}, {"fi", 0x0b}, {"fr", 0x0c}, {"hu", 0x0e}, {"it", 0x10}, {"ja", 0x11},
        {"ko", 0x12}, {"nl", 0x13}, {"nb", 0x14}, {"pl", 0x15}, {"pt", 0x16}, {"ru", 0x19},
        {"sv", 0x1d}, {"tr", 0x1f}, {"zh", 0x04},
    };
    const char *names[] = {"LC_ALL", "LC_MESSAGES", "LANG"};
    const char *locale = "";
    for (size_t i = 0; i < 3 && !*locale; i++)
        if (getenv(names[i])) locale = getenv(names[i]);
    int primary = 0;
    for (size_t i = 0; i < sizeof languages / sizeof *languages; i++)
        if (strncmp(locale, languages[i].code, 2) == 0 && !isalpha((unsigned char)locale[2]))
            primary = languages[i].primary;
    return (SUBLANG_DEFAULT << 10) | primary;
}

/*
 * Starts the named program with the command line as its argument, without waiting; an .exe is
 * started with mono. Backslashes in the name are read as slashes. Returns 0 when there is no
 * such program.
 */
int CreateProcessW(const char *application, const char *command_line, int a, int b, int c, int d, int e, int f,
                   int g, int h)
{
    if (!application) return 0;
    char *path = strdup(application);
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    struct stat info;
    size_t length = strlen(path);
    int exe = length > 4 && strcasecmp(path + length - 4, ".exe") == 0;
    if (stat(path, &info) != 0 || !S_ISREG(info.st_mode) || (!exe && access(path, X_OK) != 0)) {
        free(path);
        return 0;
    }
    const char *argv[4] = {0};
    int n = 0;
    if (exe) argv[n++] = "mono";
    argv[n++] = path;
    if (command_line && *command_line) argv[n++] = command_line;
    pid_t child = fork();
    if (child == 0) {
        if (fork() == 0) {
            execvp(argv[0], (char *const *)argv);
            _exit(127);
        }
        _exit(0);
    }
    free(path);
    if (child < 0) return 0;
    waitpid(child, NULL, 0);
    return 1;
}

/* Reads one number of the machine's battery from sysfs; 0 where there is none. */
static long battery_value(const char *name)
{
    char file[256];
    for (int i = 0; i < 4; i++) {
        snprintf(file, sizeof file, "/sys/class/power_supply/BAT%d/%s", i, name);
        FILE *f = fopen(file, "r");
        if (!f) continue;
        long value = 0;
        if (fscanf(f, "%ld", &value) != 1) value = 0;
        fclose(f);
        return value;
    }
    return 0;
}

/* 45: the battery temperature in tenths of a degree Celsius; 25: its voltage in millivolts. */
int GetSystemPowerStatusEx3(int what)
{
    if (what == 45) return (int)battery_value("temp");
    if (what == 25) return (int)(battery_value("voltage_now") / 1000);
    return 0;
}

/* The device speaks the battery level; here the sentence it would speak goes to standard output. */
void BattSound(int level, int charging)
{
    printf("Akkustand %d Prozent%s\n", level, charging == 1 ? ", wird geladen" : "");
    fflush(stdout);
}

void BattSoundEN(int level, int charging)
{
    printf("Battery level %d percent%s\n", level, charging == 1 ? ", charging" : "");
    fflush(stdout);
}
