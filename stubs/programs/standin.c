/* Stand-in for the host programs that the Visual Basic client starts and kills: the browsers
   (chrome, firefox) and the file-sharing programs (BitTorrent, emule, utorrent). Built under each
   of those names; each start appends its arguments as one line to <its own path>.log, then the
   program waits until it is killed. */
#include <stdio.h>
#include <unistd.h>

int main(int argc, char **argv)
{
    char self[4096], log[4200];
    ssize_t n = readlink("/proc/self/exe", self, sizeof self - 1);
    if (n < 0) return 1;
    self[n] = 0;
    snprintf(log, sizeof log, "%s.log", self);
    FILE *f = fopen(log, "a");
    if (f == NULL) return 1;
    for (int i = 1; i < argc; i++) fprintf(f, i > 1 ? " %s" : "%s", argv[i]);
    fputc('\n', f);
    fclose(f);
    for (;;) pause();
}
