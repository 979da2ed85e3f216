/* Stand-in for the functions of Windows' crypt32.dll and advapi32.dll that 099_ImportCerNetX509Cert
 * calls (EnumCertificate.vb, Cert.Read, Main): PFXIsPFXBlob, PFXVerifyPassword, PFXImportCertStore,
 * CertEnumCertificatesInStore, CertCloseStore, CertGetCertificateContextProperty (CERT_KEY_PROV_INFO_PROP_ID
 * only) and CryptAcquireContext (CRYPT_DELETEKEYSET, and opening a container). Built with OpenSSL to
 * libcrypt32.so and libadvapi32.so (one library, two names), which Mono loads for the DllImports.
 *
 * The user's store is a folder, $HOME/.crypt32: PFXImportCertStore writes each certificate of the
 * PFX (DER) to My/<SHA-1 thumbprint>.cer and, with CRYPT_USER_KEYSET, the private key (PEM, mode 600)
 * to Keys/<container>.pem, the container named after the certificate's thumbprint; a wrong password
 * imports nothing (NULL). The returned store lists the certificates as CERT_CONTEXTs, the one with
 * the key first; CertCloseStore frees the store and its contexts.
 * Strings: the password and names are UTF-16 (LPWStr), as the declarations marshal them. */
#include <openssl/evp.h>
#include <openssl/pem.h>
#include <openssl/pkcs12.h>
#include <openssl/x509.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

typedef struct { int cbData; unsigned char *pbData; } CRYPT_DATA_BLOB;
typedef struct {
    unsigned int dwCertEncodingType;
    unsigned char *pbCertEncoded;
    unsigned int cbCertEncoded;
    void *pCertInfo;
    void *hCertStore;
} CERT_CONTEXT;
typedef struct {
    uint16_t *ContainerName, *ProvName;
    unsigned int ProvType, Flags, ProvParam;
    void *rgProvParam;
    unsigned int KeySpec;
} CRYPT_KEY_PROV_INFO;
/* A context and, for the certificate whose key was imported, its container's name. */
typedef struct { CERT_CONTEXT ctx; char container[64]; } CERT;
typedef struct { int count; CERT *certs[64]; } STORE;

#define X509_ASN_ENCODING 1
#define PKCS_7_ASN_ENCODING 0x10000
#define CRYPT_USER_KEYSET 0x1000
#define CRYPT_DELETEKEYSET 0x10
#define CERT_KEY_PROV_INFO_PROP_ID 2
static const char PROVIDER[] = "Microsoft Enhanced Cryptographic Provider v1.0";

static char *utf8(const uint16_t *w)
{
    size_t n = 0;
    char *s;
    while (w && w[n]) n++;
    s = malloc(n * 3 + 1);
    for (n = 0; w && *w; w++) {
        unsigned c = *w;
        if (c < 0x80) s[n++] = c;
        else if (c < 0x800) { s[n++] = 0xC0 | c >> 6; s[n++] = 0x80 | (c & 0x3F); }
        else { s[n++] = 0xE0 | c >> 12; s[n++] = 0x80 | (c >> 6 & 0x3F); s[n++] = 0x80 | (c & 0x3F); }
    }
    s[n] = 0;
    return s;
}

static char *store_path(const char *sub, const char *name, const char *ext)
{
    static char path[4096];
    const char *home = getenv("HOME");
    snprintf(path, sizeof path, "%s/.crypt32", home ? home : ".");
    mkdir(path, 0700);
    snprintf(path + strlen(path), sizeof path - strlen(path), "/%s", sub);
    mkdir(path, 0700);
    snprintf(path + strlen(path), sizeof path - strlen(path), "/%s%s", name, ext);
    return path;
}

static PKCS12 *read_pfx(const CRYPT_DATA_BLOB *pfx)
{
    const unsigned char *p = pfx ? pfx->pbData : NULL;
    return p ? d2i_PKCS12(NULL, &p, pfx->cbData) : NULL;
}

int PFXIsPFXBlob(const CRYPT_DATA_BLOB *pfx)
{
    PKCS12 *p12 = read_pfx(pfx);
    PKCS12_free(p12);
    return p12 != NULL;
}

int PFXVerifyPassword(const CRYPT_DATA_BLOB *pfx, const uint16_t *password, unsigned int flags)
{
    PKCS12 *p12 = read_pfx(pfx);
    char *pass = utf8(password);
    int ok = p12 && PKCS12_verify_mac(p12, pass, -1);
    (void)flags;
    free(pass);
    PKCS12_free(p12);
    return ok;
}

static CERT *add_cert(STORE *store, X509 *x, EVP_PKEY *key, unsigned int flags)
{
    CERT *c = calloc(1, sizeof *c);
    unsigned char md[20], *der = NULL;
    unsigned int mdlen, i;
    char thumb[41];
    FILE *f;
    int len = i2d_X509(x, &der);
    X509_digest(x, EVP_sha1(), md, &mdlen);
    for (i = 0; i < 20; i++) sprintf(thumb + 2 * i, "%02X", md[i]);
    c->ctx.dwCertEncodingType = X509_ASN_ENCODING | PKCS_7_ASN_ENCODING;
    c->ctx.pbCertEncoded = der;
    c->ctx.cbCertEncoded = len;
    c->ctx.hCertStore = store;
    if ((f = fopen(store_path("My", thumb, ".cer"), "wb"))) { fwrite(der, 1, len, f); fclose(f); }
    if (key && (flags & CRYPT_USER_KEYSET)) {
        snprintf(c->container, sizeof c->container, "key-%s", thumb);
        if ((f = fopen(store_path("Keys", c->container, ".pem"), "w"))) {
            fchmod(fileno(f), 0600);
            PEM_write_PrivateKey(f, key, NULL, NULL, 0, NULL, NULL);
            fclose(f);
        }
    }
    store->certs[store->count++] = c;
    return c;
}

STORE *PFXImportCertStore(const CRYPT_DATA_BLOB *pfx, const uint16_t *password, unsigned int flags)
{
    PKCS12 *p12 = read_pfx(pfx);
    char *pass = utf8(password);
    EVP_PKEY *key = NULL;
    X509 *cert = NULL;
    STACK_OF(X509) *ca = NULL;
    STORE *store = NULL;
    int i;
    if (p12 && PKCS12_verify_mac(p12, pass, -1) && PKCS12_parse(p12, pass, &key, &cert, &ca)) {
        store = calloc(1, sizeof *store);
        if (cert) add_cert(store, cert, key, flags);
        for (i = 0; ca && i < sk_X509_num(ca) && store->count < 64; i++) add_cert(store, sk_X509_value(ca, i), NULL, flags);
    }
    EVP_PKEY_free(key);
    X509_free(cert);
    sk_X509_pop_free(ca, X509_free);
    PKCS12_free(p12);
    free(pass);
    return store;
}

CERT_CONTEXT *CertEnumCertificatesInStore(STORE *store, CERT_CONTEXT *prev)
{
    int i = 0;
    if (!store) return NULL;
    if (prev) {
        while (i < store->count && &store->certs[i]->ctx != prev) i++;
        i++;
    }
    return i < store->count ? &store->certs[i]->ctx : NULL;
}

int CertCloseStore(STORE *store, unsigned int flags)
{
    int i;
    (void)flags;
    for (i = 0; store && i < store->count; i++) {
        OPENSSL_free(store->certs[i]->ctx.pbCertEncoded);
        free(store->certs[i]);
    }
    free(store);
    return 1;
}

static size_t u16(uint16_t *dst, const char *s)
{
    size_t n = 0;
    for (; *s; s++, n++) if (dst) dst[n] = (unsigned char)*s;
    if (dst) dst[n] = 0;
    return (n + 1) * 2;
}

int CertGetCertificateContextProperty(CERT_CONTEXT *ctx, unsigned int prop, void *data, unsigned int *size)
{
    CERT *c = (CERT *)ctx;
    CRYPT_KEY_PROV_INFO *info = data;
    unsigned int need;
    if (!c || prop != CERT_KEY_PROV_INFO_PROP_ID || !c->container[0]) return 0;
    need = sizeof *info + u16(NULL, c->container) + u16(NULL, PROVIDER);
    if (!data) { *size = need; return 1; }
    if (*size < need) { *size = need; return 0; }
    memset(info, 0, sizeof *info);
    info->ContainerName = (uint16_t *)(info + 1);
    info->ProvName = (uint16_t *)((char *)info->ContainerName + u16(info->ContainerName, c->container));
    u16(info->ProvName, PROVIDER);
    info->ProvType = 1; /* PROV_RSA_FULL */
    info->KeySpec = 1;  /* AT_KEYEXCHANGE */
    *size = need;
    return 1;
}

int CryptAcquireContextW(intptr_t *prov, const uint16_t *container, const uint16_t *provider, unsigned int type, unsigned int flags)
{
    char *name = utf8(container);
    const char *path = store_path("Keys", name, ".pem");
    int ok = name[0] && access(path, F_OK) == 0;
    (void)provider; (void)type;
    if (ok && (flags & CRYPT_DELETEKEYSET)) ok = unlink(path) == 0;
    if (prov) *prov = ok && !(flags & CRYPT_DELETEKEYSET) ? 1 : 0;
    free(name);
    return ok;
}

int CryptAcquireContext(intptr_t *prov, const uint16_t *container, const uint16_t *provider, unsigned int type, unsigned int flags)
{
    return CryptAcquireContextW(prov, container, provider, type, flags);
}
