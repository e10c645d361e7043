/* Stand-in for the robot controller board: not the real device. It serves a pseudo-terminal,
 * links its slave side to the path it is given, and applies what Form1 sends:
 * "G" permit, "F" erase all (2048 bytes to 255), "A" + 4 digits address, "W" + 3 digits write,
 * "I" next address. "F" and "W" are ignored before the first "G". The bytes live in the image
 * file, raw, rewritten after each change. Every byte taken is echoed back, dropped when unread.
 * Usage: board LINK IMAGE */
#define _GNU_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

#define SIZE 2048

static const char *link_path;
static unsigned char rom[SIZE];
static int image;

static void stop(int sig)
{
    (void)sig;
    unlink(link_path);
    _exit(0);
}

static void save(void)
{
    if (pwrite(image, rom, SIZE, 0) != SIZE)
        perror("board: image");
}

int main(int argc, char **argv)
{
    if (argc != 3) {
        fprintf(stderr, "usage: board LINK IMAGE\n");
        return 2;
    }
    link_path = argv[1];
    memset(rom, 255, SIZE);
    image = open(argv[2], O_RDWR | O_CREAT, 0644);
    if (image < 0 || read(image, rom, SIZE) < 0) {
        perror("board: image");
        return 1;
    }
    save();

    int master = posix_openpt(O_RDWR | O_NOCTTY);
    if (master < 0 || grantpt(master) || unlockpt(master)) {
        perror("board: pty");
        return 1;
    }
    /* Holding the slave open keeps the line usable across the program's disconnects. */
    int slave = open(ptsname(master), O_RDWR | O_NOCTTY);
    struct termios raw;
    tcgetattr(slave, &raw);
    cfmakeraw(&raw);
    tcsetattr(slave, TCSANOW, &raw);
    fcntl(master, F_SETFL, O_NONBLOCK);

    unlink(link_path);
    if (symlink(ptsname(master), link_path)) {
        perror("board: link");
        return 1;
    }
    signal(SIGINT, stop);
    signal(SIGTERM, stop);
    signal(SIGHUP, stop);
    printf("board on %s (%s)\n", link_path, ptsname(master));
    fflush(stdout);

    int permitted = 0, addr = 0, value = 0;
    char command = 0;
    int digits = 0;
    struct pollfd p = { master, POLLIN, 0 };
    for (;;) {
        unsigned char c;
        if (poll(&p, 1, -1) < 0 && errno != EINTR)
            break;
        if (read(master, &c, 1) != 1)
            continue;
        if (write(master, &c, 1) < 0) {
            /* nobody reads the echo: drop it */
        }
        if (digits > 0 && c >= '0' && c <= '9') {
            value = value * 10 + (c - '0');
            if (--digits > 0)
                continue;
            if (command == 'A') {
                addr = value % SIZE;
            } else if (permitted) {
                rom[addr] = (unsigned char)value;
                save();
            }
            continue;
        }
        digits = 0;
        command = (char)c;
        value = 0;
        if (c == 'G') {
            permitted = 1;
        } else if (c == 'F' && permitted) {
            memset(rom, 255, SIZE);
            save();
        } else if (c == 'A') {
            digits = 4;
        } else if (c == 'W') {
            digits = 3;
        } else if (c == 'I') {
            addr = (addr + 1) % SIZE;
        }
    }
    stop(0);
    return 0;
}
