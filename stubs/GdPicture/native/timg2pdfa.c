/* Stands in for timg2pdfa.dll, the OCR engine 007 (MelranexOCR.cs) calls to turn a multi-page TIFF into a
 * searchable PDF. Built as libtimg2pdfa.so (gcc -shared -fPIC) and mapped to the DllImport name with Mono's
 * dllmap (dvOCRSB.exe.config). The work is handed on to Debian's tesseract: tesseract <image> <base> -l <lang> pdf.
 *
 * convertTiff2OcrdPdfEx(argc, argv): argv is one buffer of argc NUL-terminated tokens, as the caller builds it:
 *   --lang <lang> --image <tiff> --result <pdf>
 * Returns 0 when <pdf> was written, -1 otherwise (the caller treats -1 as failure). Backslashes in paths are
 * mapped to slashes, as the runtime maps them under MONO_IOMAP. When tesseract lacks the language's data, the
 * run is repeated with English and a note goes to stderr. */
#include <errno.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

static char *native_path(const char *p)
{
    char *c, *s = strdup(p);
    for (c = s; s && *c; c++)
        if (*c == '\\')
            *c = '/';
    return s;
}

/* A complete PDF: starts with %PDF and ends with %%EOF (tesseract writes it at the end of the run). */
static int is_pdf(const char *path)
{
    char head[5] = {0}, tail[64] = {0};
    long size;
    size_t n;
    FILE *f = fopen(path, "rb");
    if (!f)
        return 0;
    n = fread(head, 1, 4, f);
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, size > 63 ? size - 63 : 0, SEEK_SET);
    fread(tail, 1, 63, f);
    fclose(f);
    return n == 4 && memcmp(head, "%PDF", 4) == 0 && strstr(tail, "%%EOF") != NULL;
}

static int run_tesseract(const char *image, const char *base, const char *lang, const char *pdf)
{
    char *argv[8];
    int i = 0, status = 0;
    pid_t pid;
    argv[i++] = "tesseract";
    argv[i++] = (char *)image;
    argv[i++] = (char *)base;
    if (lang) {
        argv[i++] = "-l";
        argv[i++] = (char *)lang;
    }
    argv[i++] = "pdf";
    argv[i] = NULL;
    unlink(pdf);
    if (posix_spawnp(&pid, "tesseract", NULL, NULL, argv, environ) != 0)
        return -1;
    while (waitpid(pid, &status, 0) < 0) {
        if (errno == EINTR)
            continue;
        /* The runtime reaped the child first (ECHILD): judge by the output alone. */
        return is_pdf(pdf) ? 0 : -1;
    }
    return WIFEXITED(status) && WEXITSTATUS(status) == 0 && is_pdf(pdf) ? 0 : -1;
}

int convertTiff2OcrdPdfEx(int argc, const char *argv)
{
    const char *tok[64];
    const char *lang = NULL, *image = NULL, *result = NULL;
    char *in, *out, *base, *pdf;
    int i, rc;
    struct stat st;

    if (argc < 1 || argc > 64 || !argv)
        return -1;
    for (i = 0; i < argc; i++) {
        tok[i] = argv;
        argv += strlen(argv) + 1;
    }
    for (i = 0; i + 1 < argc; i++) {
        if (strcmp(tok[i], "--lang") == 0)
            lang = tok[++i];
        else if (strcmp(tok[i], "--image") == 0)
            image = tok[++i];
        else if (strcmp(tok[i], "--result") == 0)
            result = tok[++i];
    }
    if (!image || !result || !*image || !*result)
        return -1;

    in = native_path(image);
    out = native_path(result);
    base = malloc(strlen(out) + 16);
    pdf = malloc(strlen(out) + 16);
    if (!in || !out || !base || !pdf || stat(in, &st) != 0) {
        rc = -1;
        goto done;
    }
    /* tesseract writes <base>.pdf; it is renamed to the result path afterwards. */
    sprintf(base, "%s.ocr", out);
    sprintf(pdf, "%s.pdf", base);
    rc = run_tesseract(in, base, lang, pdf);
    if (rc != 0 && lang && strcmp(lang, "eng") != 0) {
        fprintf(stderr, "timg2pdfa: OCR with language '%s' failed, repeating with 'eng'\n", lang);
        rc = run_tesseract(in, base, "eng", pdf);
    }
    if (rc == 0 && rename(pdf, out) != 0)
        rc = -1;
    if (rc != 0)
        unlink(pdf);
done:
    free(in);
    free(out);
    free(base);
    free(pdf);
    return rc;
}
