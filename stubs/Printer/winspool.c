/* Printer stand-in: the Windows spooler calls (winspool.drv) that RawPrinterHelper makes, for Mono on
   Linux. Each RAW job sent to a printer is kept as a file $PRINTER_SPOOL/<printer name>/job<N>.prn
   (PRINTER_SPOOL defaults to /tmp/printers); a printer is a folder, so OpenPrinter fails for a
   printer whose folder does not exist. Build: stubs/Printer/build.sh; Mono finds it through the
   dllmap in garlerex/garlerex.dll.config. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <sys/stat.h>

typedef struct { char dir[1024]; FILE *job; } printer;
typedef struct { uint16_t *doc_name, *output_file, *data_type; } docinfo;

static void narrow(const uint16_t *w, char *out, size_t n)
{
    size_t i = 0;
    for (; w && w[i] && i + 1 < n; i++) out[i] = w[i] < 128 ? (char)w[i] : '_';
    out[i] = 0;
}

int OpenPrinterW(const uint16_t *name, printer **handle, void *defaults)
{
    const char *spool = getenv("PRINTER_SPOOL");
    char n[256];
    struct stat st;
    printer *p = calloc(1, sizeof *p);
    narrow(name, n, sizeof n);
    snprintf(p->dir, sizeof p->dir, "%s/%s", spool ? spool : "/tmp/printers", n);
    if (!n[0] || strchr(n, '/') || stat(p->dir, &st) != 0 || !S_ISDIR(st.st_mode)) { free(p); *handle = 0; return 0; }
    *handle = p;
    return 1;
}

int StartDocPrinterW(printer *p, int level, docinfo *di)
{
    char path[1100];
    struct stat st;
    for (int i = 1; ; i++)
    {
        snprintf(path, sizeof path, "%s/job%d.prn", p->dir, i);
        if (stat(path, &st) != 0) break;
    }
    p->job = fopen(path, "wb");
    return p->job != 0;
}

int StartPagePrinter(printer *p) { return p->job != 0; }

int WritePrinter(printer *p, const void *bytes, int count, int *written)
{
    *written = p->job ? (int)fwrite(bytes, 1, (size_t)count, p->job) : 0;
    return *written == count;
}

int EndPagePrinter(printer *p) { return p->job != 0; }

int EndDocPrinter(printer *p)
{
    int ok = p->job && fclose(p->job) == 0;
    p->job = 0;
    return ok;
}

int ClosePrinter(printer *p)
{
    if (p->job) fclose(p->job);
    free(p);
    return 1;
}
