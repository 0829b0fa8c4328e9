/* Device stand-in for the RS-485 bus of ELRELIO-BAT load-cell boards that VELNEZA talks to.
   It opens a pseudo-terminal, links it as LINK (e.g. COM7 in VELNEZA's folder, which Mono opens
   as a relative path), and answers the boards' protocol from BOARDS-FILE, one board a line:

     address serial-number calibration-name unit resolution weight temperature [param=value ...]

   Commands are ":" + 2-hex-digit address + command + CR; ":??" lists all addresses. Replies end
   in CR; each goes out whole, after the time its characters take on a 9600-baud line. Tare,
   written parameters and the real-time clock (parameters 291-297, latched by "k") are kept while
   it runs.
   Usage: boards BOARDS-FILE LINK */
#define _GNU_SOURCE
#include <fcntl.h>
#include <math.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

#define MAX_BOARDS 64
#define MAX_PARAMS 400

struct board {
    char address[3];
    char serial[16];
    char name[40];
    char user_unit[16];
    double weight, temperature, tare;
    int tare_on;
    char last_weight[32];
    char params[MAX_PARAMS][24];
};

static struct board boards[MAX_BOARDS];
static int board_count;
static time_t rtc_offset; /* board clock = now + rtc_offset */
static int out_fd;
static const char *link_path;

static const double resolutions[] = { 0.0001, 0.0002, 0.0005, 0.001, 0.002, 0.005, 0.01, 0.02, 0.05,
                                      0.1, 0.2, 0.5, 1, 2, 5, 10, 20, 50 };

/* Three characters a number, first character in the most significant byte (as the board keeps
   names and serial numbers); a 0 ends the text. */
static void pack_text(struct board *b, const char *text, int first_param, int count)
{
    int len = (int)strlen(text), i, k;
    for (i = 0; i < count; i++) {
        int value = 0;
        for (k = 0; k < 3 && 3 * i + k < len; k++)
            value = (value << 8) | (unsigned char)text[3 * i + k];
        snprintf(b->params[first_param + i], sizeof b->params[0], "%d", value);
    }
}

static void load_boards(const char *file)
{
    char line[512];
    FILE *f = fopen(file, "r");
    if (!f) {
        perror(file);
        exit(1);
    }
    while (fgets(line, sizeof line, f) && board_count < MAX_BOARDS) {
        struct board *b = &boards[board_count];
        int unit, resolution, used, p;
        char *rest;
        if (line[0] == '#' || line[0] == '\n' || line[0] == '\r')
            continue;
        memset(b, 0, sizeof *b);
        for (p = 0; p < MAX_PARAMS; p++)
            strcpy(b->params[p], "0");
        if (sscanf(line, "%2s %15s %39s %d %d %lf %lf%n", b->address, b->serial, b->name, &unit, &resolution,
                   &b->weight, &b->temperature, &used) != 7) {
            fprintf(stderr, "%s: bad line: %s", file, line);
            exit(1);
        }
        snprintf(b->params[2], sizeof b->params[0], "%d", unit);
        snprintf(b->params[5], sizeof b->params[0], "%d", resolution);
        strcpy(b->params[12], "5");
        strcpy(b->params[30], "85"); /* calibration table A: flag, mV/V low and high, A/D low and high */
        strcpy(b->params[32], "3");
        strcpy(b->params[34], "8388607");
        strcpy(b->params[73], "nan");
        pack_text(b, b->serial, 266, 5);
        pack_text(b, b->name, 274, 11);
        for (rest = strtok(line + used, " \t\r\n"); rest; rest = strtok(NULL, " \t\r\n")) {
            char *eq = strchr(rest, '=');
            if (!eq || (p = atoi(rest)) <= 0 || p >= MAX_PARAMS)
                continue;
            snprintf(b->params[p], sizeof b->params[0], "%s", eq + 1);
            if (p == 73) { /* a user-defined unit: 73=<unit text> */
                snprintf(b->user_unit, sizeof b->user_unit, "%s", eq + 1);
                strcpy(b->params[73], "1");
            }
        }
        board_count++;
    }
    fclose(f);
}

/* The reply whole, after the time its characters take on a 9600-baud line (about 1 ms each), as
   a USB serial adapter hands it on. */
static void send_reply(const char *text)
{
    long line_ns = 1042000L * (long)strlen(text);
    struct timespec line_time = { line_ns / 1000000000L, line_ns % 1000000000L };
    ssize_t written;
    printf("> %s\n", text);
    fflush(stdout);
    nanosleep(&line_time, NULL);
    for (; *text; text += written)
        if ((written = write(out_fd, text, strlen(text))) <= 0)
            return;
}

static int decimals_of(struct board *b)
{
    int index = atoi(b->params[5]);
    double resolution = resolutions[index >= 0 && index < 18 ? index : 7];
    int d = 0;
    while (d < 4 && fabs(resolution * pow(10, d) - floor(resolution * pow(10, d) + 0.5)) > 1e-9)
        d++;
    return d;
}

static void rtc_param(int param, char *out, size_t size)
{
    time_t now = time(NULL) + rtc_offset;
    struct tm t;
    gmtime_r(&now, &t);
    int values[] = { t.tm_year + 1900, t.tm_mon + 1, t.tm_mday, t.tm_wday, t.tm_hour, t.tm_min, t.tm_sec };
    snprintf(out, size, "%d", values[param - 291]);
}

/* "k": the clock takes the date and time written to parameters 291-297. */
static void rtc_latch(struct board *b)
{
    struct tm t = { 0 };
    t.tm_year = atoi(b->params[291]) - 1900;
    t.tm_mon = atoi(b->params[292]) - 1;
    t.tm_mday = atoi(b->params[293]);
    t.tm_hour = atoi(b->params[295]);
    t.tm_min = atoi(b->params[296]);
    t.tm_sec = atoi(b->params[297]);
    rtc_offset = timegm(&t) - time(NULL);
}

static void answer(struct board *b, const char *cmd)
{
    char reply[128], value[32];
    int param;
    double net = b->weight - b->tare;

    if (strcmp(cmd, "!") == 0 || strcmp(cmd, "_") == 0) {
        snprintf(b->last_weight, sizeof b->last_weight, "%.*f", decimals_of(b), net);
        snprintf(reply, sizeof reply, "%s\r", b->last_weight);
    } else if (strcmp(cmd, "#LW") == 0) {
        snprintf(reply, sizeof reply, "%s\r", b->last_weight);
    } else if (strcmp(cmd, "<") == 0) {
        snprintf(reply, sizeof reply, "%.1f\r", b->temperature);
    } else if (strcmp(cmd, "g") == 0) { /* A/D counts of the load-cell signal */
        snprintf(reply, sizeof reply, "%d\r", (int)lround(b->weight * 100));
    } else if (strcmp(cmd, "v") == 0) {
        snprintf(reply, sizeof reply, "ELRELIO-BAT V3.10\n\r");
    } else if (strcmp(cmd, "z") == 0) {
        b->tare = b->weight;
        b->tare_on = 1;
        snprintf(reply, sizeof reply, "z\r");
    } else if (strcmp(cmd, "Z") == 0) {
        b->tare = 0;
        b->tare_on = 0;
        snprintf(reply, sizeof reply, "Z\r");
    } else if (strcmp(cmd, "#ZF") == 0) {
        snprintf(reply, sizeof reply, "%dZF\r", b->tare_on ? 0x55 : 0xAA);
    } else if (strcmp(cmd, "#GU") == 0) {
        snprintf(reply, sizeof reply, "#GU%s\r", b->user_unit);
    } else if (strcmp(cmd, "#FL") == 0) {
        snprintf(reply, sizeof reply, "1\r");
    } else if (strcmp(cmd, "k") == 0) {
        rtc_latch(b);
        snprintf(reply, sizeof reply, "k\r");
    } else if ((cmd[0] == 'R' || cmd[0] == 'r') && (param = atoi(cmd + 1)) >= 0 && param < MAX_PARAMS) {
        if (param >= 291 && param <= 297)
            rtc_param(param, value, sizeof value);
        else
            snprintf(value, sizeof value, "%s", b->params[param]);
        snprintf(reply, sizeof reply, "%s %s\r", cmd + 1, value);
    } else if ((cmd[0] == 'W' || cmd[0] == 'w') && strchr(cmd, ',') && (param = atoi(cmd + 1)) > 0 && param < MAX_PARAMS) {
        snprintf(b->params[param], sizeof b->params[0], "%s", strchr(cmd, ',') + 1);
        snprintf(reply, sizeof reply, "%.*s %s\r", (int)(strchr(cmd, ',') - cmd - 1), cmd + 1, b->params[param]);
    } else {
        snprintf(reply, sizeof reply, "?\r");
    }
    send_reply(reply);
}

static void handle(const char *line)
{
    char address[3];
    int i;

    printf("< %s\n", line);
    fflush(stdout);
    if (line[0] != ':')
        return;
    if (strcmp(line, ":??") == 0) {
        char list[4 * MAX_BOARDS + 1] = "";
        for (i = 0; i < board_count; i++) {
            strcat(list, boards[i].address);
            strcat(list, "\r");
        }
        send_reply(list);
        return;
    }
    if (strlen(line) < 4)
        return;
    memcpy(address, line + 1, 2);
    address[2] = 0;
    if (strcmp(address, "40") == 0 && strcmp(line + 3, "#HL") == 0) { /* master address: cloud hello */
        send_reply("Hello\r");
        return;
    }
    /* Only the first of several boards on one address answers; an unknown address stays silent. */
    for (i = 0; i < board_count; i++)
        if (strcmp(boards[i].address, address) == 0) {
            answer(&boards[i], line + 3);
            return;
        }
}

static void remove_link(int sig)
{
    unlink(link_path);
    _exit(sig == SIGTERM || sig == SIGINT ? 0 : 1);
}

int main(int argc, char **argv)
{
    char line[256], c;
    size_t length = 0;
    struct termios raw;
    int master, slave;

    if (argc != 3) {
        fprintf(stderr, "usage: %s BOARDS-FILE LINK\n", argv[0]);
        return 2;
    }
    load_boards(argv[1]);
    master = posix_openpt(O_RDWR | O_NOCTTY);
    if (master < 0 || grantpt(master) || unlockpt(master)) {
        perror("pty");
        return 1;
    }
    /* Holding the slave open keeps the master readable while the program closes and reopens it. */
    slave = open(ptsname(master), O_RDWR | O_NOCTTY);
    tcgetattr(slave, &raw);
    cfmakeraw(&raw);
    tcsetattr(slave, TCSANOW, &raw);
    link_path = argv[2];
    unlink(link_path);
    if (symlink(ptsname(master), link_path)) {
        perror(link_path);
        return 1;
    }
    signal(SIGTERM, remove_link);
    signal(SIGINT, remove_link);
    out_fd = master;
    printf("%d boards on %s -> %s\n", board_count, link_path, ptsname(master));
    fflush(stdout);

    while (read(master, &c, 1) == 1) {
        if (c == '\r') {
            line[length] = 0;
            handle(line);
            length = 0;
        } else if (c != '\n' && length < sizeof line - 1) {
            line[length++] = c;
        }
    }
    remove_link(0);
    return 0;
}
