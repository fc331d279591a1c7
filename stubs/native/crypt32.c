/* Stand-in de Crypt32.dll pour TransCAM sous Mono : les deux fonctions par lesquelles 002
 * (CertificateUtil.IsCertificateInCrl) cherche le certificat de chiffrement de l'assureur dans la
 * liste de révocation (CRL, DER) : CryptQueryObject lit la CRL avec OpenSSL et rend un CRL_CONTEXT
 * dont le CRL_INFO liste les numéros de série révoqués (octets de poids faible en tête, comme
 * Windows) ; CertFreeCRLContext le libère. Les structures suivent celles de 002 (CryptoApi.vb). */
#include <openssl/x509.h>
#include <stdlib.h>
#include <string.h>

typedef struct {
    int cb;
    unsigned char *pb;
} Blob;

typedef struct {
    Blob serie;
    int date_basse, date_haute;
    int nb_extensions;
    void *extensions;
} Entree;

typedef struct {
    int version;
    char *algorithme;
    Blob parametres;
    Blob emetteur;
    long long mise_a_jour, prochaine;
    int nb_entrees;
    Entree *entrees;
    int nb_extensions;
    void *extensions;
} Info;

typedef struct {
    int encodage;
    unsigned char *crl;
    int lg_crl;
    Info *info;
    void *magasin;
} Contexte;

#define CERT_QUERY_OBJECT_BLOB 2

int CryptQueryObject(int type, const Blob *objet, int contenus, int formats, int options, void *encodage,
                     void *contenu, void *format, void **magasin, void *message, Contexte **contexte)
{
    (void)contenus, (void)formats, (void)options, (void)encodage, (void)contenu, (void)format, (void)message;
    const unsigned char *p = objet ? objet->pb : NULL;
    X509_CRL *crl = type == CERT_QUERY_OBJECT_BLOB && p ? d2i_X509_CRL(NULL, &p, objet->cb) : NULL;
    if (!crl)
        return 0;
    STACK_OF(X509_REVOKED) *revoques = X509_CRL_get_REVOKED(crl);
    Contexte *c = calloc(1, sizeof *c);
    c->info = calloc(1, sizeof *c->info);
    c->info->nb_entrees = sk_X509_REVOKED_num(revoques);
    c->info->entrees = calloc(c->info->nb_entrees + 1, sizeof(Entree));
    for (int i = 0; i < c->info->nb_entrees; i++) {
        const ASN1_INTEGER *s = X509_REVOKED_get0_serialNumber(sk_X509_REVOKED_value(revoques, i));
        Blob *b = &c->info->entrees[i].serie;
        b->cb = s->length;
        b->pb = malloc(s->length);
        for (int j = 0; j < s->length; j++)
            b->pb[j] = s->data[s->length - 1 - j];
    }
    X509_CRL_free(crl);
    if (magasin)
        *magasin = NULL;
    *contexte = c;
    return 1;
}

int CertFreeCRLContext(Contexte *c)
{
    if (!c)
        return 1;
    for (int i = 0; i < c->info->nb_entrees; i++)
        free(c->info->entrees[i].serie.pb);
    free(c->info->entrees);
    free(c->info);
    free(c);
    return 1;
}
