/*
 * Stand-in for a serial port's modem lines, for running the program under Mono with
 * pseudo-terminals as serial ports. Linux refuses the modem-line ioctls on a pseudo-terminal,
 * and Mono's SerialPort needs them to open a port and to set or read its lines.
 *
 * Preloaded into Mono (LD_PRELOAD), it answers TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC for a
 * terminal that refuses them, and passes every other call on. Each such terminal's lines live in
 * a text file of words (RTS DTR CTS DSR CD RI, each one present when raised) named after the
 * terminal: /dev/pts/3 keeps them in $TON2_SERIAL_DIR/pts-3 (/tmp when unset). A tester writes
 * CTS, DSR, CD or RI there to raise them, and reads RTS and DTR there.
 *
 * Build: gcc -shared -fPIC -o libserial.so serial.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <unistd.h>

#define OUTPUTS (TIOCM_RTS | TIOCM_DTR)

static const struct {
  const char *name;
  int bit;
} lines[] = {
  { "RTS", TIOCM_RTS }, { "DTR", TIOCM_DTR }, { "CTS", TIOCM_CTS },
  { "DSR", TIOCM_DSR }, { "CD", TIOCM_CD }, { "RI", TIOCM_RI },
};

static int lines_path(int fd, char *path, size_t size) {
  char link[64], target[256], *p;
  const char *dir = getenv("TON2_SERIAL_DIR");
  ssize_t n;
  snprintf(link, sizeof(link), "/proc/self/fd/%d", fd);
  n = readlink(link, target, sizeof(target) - 1);
  if (n <= 5) return 0;
  target[n] = 0;
  for (p = target + 5; *p; p++)
    if (*p == '/') *p = '-';
  snprintf(path, size, "%s/%s", dir && *dir ? dir : "/tmp", target + 5);
  return 1;
}

static int read_lines(const char *path) {
  char word[16];
  int bits = 0;
  size_t i;
  FILE *f = fopen(path, "r");
  if (!f) return 0;
  while (fscanf(f, "%15s", word) == 1)
    for (i = 0; i < sizeof(lines) / sizeof(lines[0]); i++)
      if (strcmp(word, lines[i].name) == 0) bits |= lines[i].bit;
  fclose(f);
  return bits;
}

static void write_lines(const char *path, int bits) {
  size_t i;
  FILE *f = fopen(path, "w");
  if (!f) return;
  for (i = 0; i < sizeof(lines) / sizeof(lines[0]); i++)
    if (bits & lines[i].bit) fprintf(f, "%s ", lines[i].name);
  fprintf(f, "\n");
  fclose(f);
}

int ioctl(int fd, unsigned long request, ...) {
  static int (*real_ioctl)(int, unsigned long, void *);
  char path[512];
  int result, saved, bits, *value;
  va_list ap;
  void *arg;
  va_start(ap, request);
  arg = va_arg(ap, void *);
  va_end(ap);
  if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
  result = real_ioctl(fd, request, arg);
  if (result != -1 || (request != TIOCMGET && request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC))
    return result;
  saved = errno;
  if (!isatty(fd) || !lines_path(fd, path, sizeof(path))) {
    errno = saved;
    return result;
  }
  value = arg;
  bits = read_lines(path);
  switch (request) {
  case TIOCMGET: *value = bits; return 0;
  case TIOCMSET: bits &= ~OUTPUTS; break;
  case TIOCMBIC: bits &= ~(*value & OUTPUTS); break;
  }
  if (request != TIOCMBIC) bits |= *value & OUTPUTS;
  write_lines(path, bits);
  return 0;
}
