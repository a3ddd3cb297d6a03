/*
 * Stand-in for the Windows credential store (advapi32.dll) under Mono on Linux: CredReadW,
 * CredWriteW and CredFree, as CredentialsAPI in src/app.vb calls them. Each generic credential is
 * kept in a file under ~/.local/share/calneRel-credentials, named by the hex of its target name.
 * Build: gcc -shared -fPIC -o libadvapi32.so advapi32.c; Mono finds it through LD_LIBRARY_PATH.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

typedef struct {
    int32_t Flags, Type;
    uint16_t *TargetName, *Comment;
    uint32_t LastWrittenLow, LastWrittenHigh;
    int32_t CredentialBlobSize;
    uint8_t *CredentialBlob;
    int32_t Persist, AttributeCount;
    void *Attributes;
    uint16_t *TargetAlias, *UserName;
} CREDENTIALW;

static size_t wlen(const uint16_t *s) { size_t n = 0; while (s[n]) n++; return n; }

/* The file of a target: its UTF-16 code units in hex, so any name makes a safe file name. */
static void path_of(const uint16_t *target, char *out, size_t size) {
    const char *home = getenv("HOME");
    size_t n = (size_t)snprintf(out, size, "%s/.local/share/calneRel-credentials/", home ? home : ".");
    for (size_t i = 0; target[i] && n + 5 < size; i++) n += (size_t)snprintf(out + n, size - n, "%04x", target[i]);
}

int CredReadW(const uint16_t *target, int32_t type, uint32_t flags, CREDENTIALW **credential) {
    char path[4096];
    (void)type; (void)flags;
    path_of(target, path, sizeof path);
    FILE *f = fopen(path, "rb");
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    size_t tlen = (wlen(target) + 1) * 2;
    /* One block holds the record, the target name and the blob (with two zero bytes after it). */
    uint8_t *block = calloc(1, sizeof(CREDENTIALW) + tlen + (size_t)size + 2);
    CREDENTIALW *c = (CREDENTIALW *)block;
    c->Type = 1;
    c->Persist = 2;
    c->TargetName = (uint16_t *)(block + sizeof(CREDENTIALW));
    memcpy(c->TargetName, target, tlen);
    c->CredentialBlob = block + sizeof(CREDENTIALW) + tlen;
    c->CredentialBlobSize = (int32_t)fread(c->CredentialBlob, 1, (size_t)size, f);
    fclose(f);
    *credential = c;
    return 1;
}

int CredWriteW(const CREDENTIALW *credential, uint32_t flags) {
    char path[4096];
    (void)flags;
    path_of(credential->TargetName, path, sizeof path);
    /* Make each folder of the path that is missing. */
    for (char *p = strchr(path + 1, '/'); p; p = strchr(p + 1, '/')) {
        *p = 0;
        mkdir(path, 0700);
        *p = '/';
    }
    FILE *f = fopen(path, "wb");
    if (!f) return 0;
    fwrite(credential->CredentialBlob, 1, (size_t)credential->CredentialBlobSize, f);
    fclose(f);
    return 1;
}

void CredFree(void *buffer) { free(buffer); }
