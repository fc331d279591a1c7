/* Stand-in de FISISV32.DLL (suite de fisisv32.c) : la facture, le lot, le fichier et les retours.
 *   FISISV_CommencerFSE / CompleterFSE / TerminerFSE : la facture est assemblée des groupes
 *     stockés, signée avec la clé de la CPS du lecteur (cps-cle.pem du dossier des cartes, après
 *     contrôle du code porteur et de l'habilitation à signer une FSE) et rendue en un groupe 160
 *     (161 pour une DRE) : critère de regroupement en lot (« B2 », n° de facturation, régime,
 *     caisse, centre de la carte Vitale), n° de facture, date, part AMO et total en centimes
 *     (groupes 1610), la facture (ses groupes, un par ligne) en base64 et sa signature en base64.
 *   FISISV_CommencerLot / CompleterLot / TerminerLot : le lot (groupes 7, 8, 6, 15 et les
 *     factures signées, toutes du même critère) est signé avec la CPS (habilitation à signer un
 *     lot) ; RecupStruct rend le groupe 10 (regroupement de fichier : « SV14070 », n° de
 *     facturation, régime, spécialité, caisse), 13 (identification du lot) et 11 (la ligne du
 *     lot dans le fichier : « L », le lot (ses groupes, un par ligne) en base64, « . », sa
 *     signature en base64).
 *   FISISV_FormaterFichier : l'entête (20, 25 pour une DRE) et la fin (21, 26) du fichier, des
 *     lignes « HDR;… » et « FIN;… » champs séparés par « ; ». Chaque ligne (entête, lot, fin)
 *     finit par son saut de ligne : le code les écrit bout à bout.
 *   FISISV_TraduireARL : chaque ligne « ARL;n°;date;type émetteur;émetteur;destinataire;lot;
 *     date de réception;type de code;code;libellé » de l'ARL devient un groupe 31.
 *   FISISV_VerifCRCFichier : la dernière ligne « CRC=xxxxxxxx » est le CRC32 de ce qui précède.
 *   FISISV_ZLIB_* : gzip par la zlib. */
#include "commun.h"
#include "fisisv32.h"

#include <openssl/evp.h>
#include <openssl/pem.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <zlib.h>

#define STRUCTURE_INCORRECTE 0xF00C /* une facture ou un lot incomplet ou incohérent */
#define NON_HABILITE 0xF00D       /* la situation de la CPS n'est pas habilitée à signer */
#define SIGNATURE_IMPOSSIBLE 0xF00E
#define VITALE_ABSENTE 61457
#define ARL_ILLISIBLE 0xF100

typedef struct {
    Bloc *b;
    int n;
} Liste;

static Liste fse, lot; /* groupes de la facture et du lot en cours */

static void vider_liste(Liste *l)
{
    for (int i = 0; i < l->n; i++)
        vider_bloc(&l->b[i]);
    free(l->b);
    l->b = NULL;
    l->n = 0;
}

static int ajouter_groupe(Liste *l, const char *tampon)
{
    if (!tampon || atoi(tampon) <= 0)
        return STRUCTURE_INCORRECTE;
    l->b = realloc(l->b, (l->n + 1) * sizeof(Bloc));
    memset(&l->b[l->n], 0, sizeof(Bloc));
    tampon_en_bloc(tampon, &l->b[l->n++]);
    return 0;
}

static const char *champ(const Bloc *b, int i) { return b && i < b->nb ? b->champs[i] : ""; }

static const Bloc *groupe(const Liste *l, int type)
{
    for (int i = 0; i < l->n; i++)
        if (l->b[i].type == type)
            return &l->b[i];
    return NULL;
}

/* Les groupes dans leur forme de tampon, un par ligne. */
static char *assembler(const Liste *l)
{
    char *r = strdup("");
    for (int i = 0; i < l->n; i++) {
        char *t = bloc_en_tampon(&l->b[i]);
        r = realloc(r, strlen(r) + strlen(t) + 2);
        strcat(strcat(r, t), "\n");
        free(t);
    }
    return r;
}

static char *base64(const unsigned char *d, size_t lg)
{
    char *r = malloc(4 * ((lg + 2) / 3) + 1);
    EVP_EncodeBlock((unsigned char *)r, d, (int)lg);
    return r;
}

/* Signature SHA-256 du texte par la clé de la CPS, en base64 ; NULL sans clé. */
static char *signer(const char *texte)
{
    char chemin[4096];
    unsigned char sig[1024];
    size_t lg = sizeof sig;
    char *r = NULL;
    snprintf(chemin, sizeof chemin, "%s/cps-cle.pem", dossier_cartes());
    FILE *f = fopen(chemin, "r");
    if (!f)
        return NULL;
    EVP_PKEY *cle = PEM_read_PrivateKey(f, NULL, NULL, NULL);
    fclose(f);
    EVP_MD_CTX *ctx = EVP_MD_CTX_new();
    if (cle && EVP_DigestSignInit(ctx, NULL, EVP_sha256(), NULL, cle) == 1 &&
        EVP_DigestSign(ctx, sig, &lg, (const unsigned char *)texte, strlen(texte)) == 1)
        r = base64(sig, lg);
    EVP_MD_CTX_free(ctx);
    EVP_PKEY_free(cle);
    return r;
}

/* Contrôle la CPS et son code porteur, puis l'habilitation de sa situation (champ 19 : FSE,
 * 20 : lot) ; garde le n° de facturation et la spécialité de la situation. */
static int controler_cps(const char *code_porteur, int habilitation, char *facturation, char *specialite)
{
    int r = verifier_cps(code_porteur);
    if (r)
        return r;
    for (int i = 0; i < nb_blocs; i++)
        if (blocs[i].type == 2 && strcmp(champ(&blocs[i], habilitation), "1") == 0) {
            snprintf(facturation, 16, "%s", champ(&blocs[i], 8));
            snprintf(specialite, 8, "%s", champ(&blocs[i], 13));
            return 0;
        }
    return NON_HABILITE;
}

static void ajouter(Bloc *b, const char *texte) { ajouter_champ(b, texte, strlen(texte)); }

/* ---- facture ------------------------------------------------------------------------------ */

int FISISV_CommencerFSE(void)
{
    vider_liste(&fse);
    return 0;
}

int FISISV_CompleterFSE(const char *bloc, int lg)
{
    (void)lg;
    return ajouter_groupe(&fse, bloc);
}

int FISISV_TerminerFSE(const char *lecteur_cps, const char *lecteur_vitale, const char *code_porteur,
                       int facture, int mode)
{
    char facturation[16], specialite[8], crl[64], montant[32], total[32];
    (void)lecteur_cps, (void)lecteur_vitale, (void)mode;
    int r = controler_cps(code_porteur, 19, facturation, specialite);
    const Bloc *ident = groupe(&fse, 1110), *assure = groupe(&fse, 101);
    if (r)
        return r;
    if (!ident)
        return STRUCTURE_INCORRECTE;
    /* Le régime, la caisse et le centre de l'assuré : ceux de la facture, sinon ceux de la
     * carte Vitale du lecteur. */
    if (!assure) {
        if (!lire_fichier("vitale.txt", NULL, 0))
            return VITALE_ABSENTE;
        for (int i = 0; i < nb_blocs; i++)
            if (blocs[i].type == 101)
                assure = &blocs[i];
        if (!assure)
            return VITALE_ABSENTE;
    }
    snprintf(crl, sizeof crl, "B2%.9s%.2s%.3s%.4s", facturation, champ(assure, 9), champ(assure, 10), champ(assure, 11));
    long amo = 0, tot = 0;
    for (int i = 0; i < fse.n; i++)
        if (fse.b[i].type == 1610) {
            amo += atol(champ(&fse.b[i], 13));
            tot += atol(champ(&fse.b[i], 5));
        }
    snprintf(montant, sizeof montant, "%ld", amo);
    snprintf(total, sizeof total, "%ld", tot);
    char *texte = assembler(&fse), *signature = signer(texte);
    if (!signature) {
        free(texte);
        return SIGNATURE_IMPOSSIBLE;
    }
    char *donnees = base64((unsigned char *)texte, strlen(texte));
    char numero[16], date[16];
    snprintf(numero, sizeof numero, "%s", champ(ident, 0));
    snprintf(date, sizeof date, "%s", champ(ident, 2));
    vider_blocs();
    /* 1 : FSE, 2 : DRE, 3 : FSE et DRE (la DRE en second). */
    for (int type = facture == 2 ? 161 : 160; type <= (facture == 1 ? 160 : 161); type++) {
        Bloc *b = nouveau_bloc(type, 0);
        const char *champs[] = {crl, numero, date, montant, total, donnees, signature};
        for (size_t i = 0; i < sizeof champs / sizeof *champs; i++)
            ajouter(b, champs[i]);
    }
    free(texte);
    free(signature);
    free(donnees);
    return 0;
}

/* ---- lot ---------------------------------------------------------------------------------- */

int FISISV_CommencerLot(void)
{
    vider_liste(&lot);
    return 0;
}

int FISISV_CompleterLot(const char *bloc, int lg)
{
    (void)lg;
    return ajouter_groupe(&lot, bloc);
}

int FISISV_TerminerLot(const char *lecteur_cps, const char *lecteur_vitale, const char *code_porteur)
{
    char facturation[16], specialite[8], cle[128], destinataire[32], regroupement[64];
    (void)lecteur_cps, (void)lecteur_vitale;
    int r = controler_cps(code_porteur, 20, facturation, specialite), factures = 0;
    const Bloc *emetteur = groupe(&lot, 8), *critere = groupe(&lot, 6);
    if (r)
        return r;
    if (!emetteur || !critere)
        return STRUCTURE_INCORRECTE;
    /* Les factures du lot sont signées et toutes du critère du lot. */
    snprintf(cle, sizeof cle, "%s", champ(critere, 0));
    for (int i = 0; i < lot.n; i++)
        if (lot.b[i].type >= 150 && lot.b[i].type <= 162) {
            if (strcasecmp(champ(&lot.b[i], 0), cle) != 0 || lot.b[i].nb < 7)
                return STRUCTURE_INCORRECTE;
            factures++;
        }
    if (!factures || strlen(cle) < 16)
        return STRUCTURE_INCORRECTE;
    char *texte = assembler(&lot), *signature = signer(texte);
    if (!signature) {
        free(texte);
        return SIGNATURE_IMPOSSIBLE;
    }
    char *donnees = base64((unsigned char *)texte, strlen(texte));
    char *ligne = malloc(strlen(donnees) + strlen(signature) + 4);
    sprintf(ligne, "L%s.%s\n", donnees, signature);
    /* Critère : B2, n° de facturation (3-11), régime (12-13), caisse (14-16), centre. */
    snprintf(regroupement, sizeof regroupement, "SV14070%.9s%.2s%.2s%.3s", cle + 2, cle + 11, specialite, cle + 13);
    snprintf(destinataire, sizeof destinataire, "000000%.2s%.3s", cle + 11, cle + 13);
    vider_blocs();
    ajouter(nouveau_bloc(10, 0), regroupement);
    Bloc *b = nouveau_bloc(13, 0);
    const char *champs[] = {"B2", "1", champ(emetteur, 6), destinataire, champ(emetteur, 9), "", "SV140700"};
    for (size_t i = 0; i < sizeof champs / sizeof *champs; i++)
        ajouter(b, champs[i]);
    ajouter(nouveau_bloc(11, 0), ligne);
    free(texte);
    free(signature);
    free(donnees);
    free(ligne);
    return 0;
}

/* ---- fichier ------------------------------------------------------------------------------ */

/* Les champs d'un ou plusieurs groupes, séparés par « ; », après le préfixe. */
static void joindre(char *r, size_t lg, const char *prefixe, const Bloc **b, int n)
{
    snprintf(r, lg, "%s", prefixe);
    for (int k = 0; k < n; k++)
        for (int i = 0; i < b[k]->nb; i++)
            snprintf(r + strlen(r), lg - strlen(r), ";%s", b[k]->champs[i]);
}

int FISISV_FormaterFichier(const char *b10, int l10, const char *b12, int l12, const char *b14, int l14)
{
    Bloc g[3] = {{0}};
    char entete[2048], fin[256];
    (void)l10, (void)l12, (void)l14;
    tampon_en_bloc(b10, &g[0]);
    tampon_en_bloc(b12, &g[1]);
    tampon_en_bloc(b14, &g[2]);
    int dre = g[0].type == 90;
    if (g[1].nb < 4 || g[2].nb < 2 || !g[0].nb) {
        for (int i = 0; i < 3; i++)
            vider_bloc(&g[i]);
        return STRUCTURE_INCORRECTE;
    }
    const Bloc *t[] = {&g[0], &g[1], &g[2]};
    joindre(entete, sizeof entete, "HDR", t, 3);
    snprintf(fin, sizeof fin, "FIN;%s;%s\n", g[1].champs[2], g[1].champs[3]);
    strcat(entete, "\n");
    vider_blocs();
    ajouter(nouveau_bloc(dre ? 25 : 20, 0), entete);
    ajouter(nouveau_bloc(dre ? 26 : 21, 0), fin);
    for (int i = 0; i < 3; i++)
        vider_bloc(&g[i]);
    return 0;
}

/* ---- retours ------------------------------------------------------------------------------ */

int FISISV_TraduireARL(const char *tampon, int lg)
{
    Bloc arl = {0};
    (void)lg;
    tampon_en_bloc(tampon, &arl);
    vider_blocs();
    char *texte = strdup(champ(&arl, 0)), *reste = texte, *l;
    vider_bloc(&arl);
    while ((l = strsep(&reste, "\r\n"))) {
        if (strncmp(l, "ARL;", 4) != 0)
            continue;
        Bloc *b = nouveau_bloc(31, 0);
        for (char *c = l + 4, *q; c; c = q) {
            q = strchr(c, ';');
            ajouter_champ(b, c, q ? (size_t)(q++ - c) : strlen(c));
        }
        if (b->nb != 10) {
            free(texte);
            vider_blocs();
            return ARL_ILLISIBLE;
        }
    }
    free(texte);
    return nb_blocs ? 0 : ARL_ILLISIBLE;
}

/* 0 : liste complète et juste ; -1 : pas de ligne CRC ; -2 : CRC faux ; -3 : illisible. */
int FISISV_VerifCRCFichier(const char *fichier)
{
    char *chemin = chemin_unix(fichier);
    FILE *f = fopen(chemin, "rb");
    free(chemin);
    if (!f)
        return -3;
    fseek(f, 0, SEEK_END);
    long lg = ftell(f);
    rewind(f);
    char *d = malloc(lg + 1);
    lg = (long)fread(d, 1, lg, f);
    fclose(f);
    d[lg] = 0;
    char *crc = strstr(d, "CRC=");
    int r = -1;
    while (crc && strstr(crc + 1, "CRC="))
        crc = strstr(crc + 1, "CRC=");
    if (crc && (crc == d || crc[-1] == '\n'))
        r = strtoul(crc + 4, NULL, 16) == crc32(0, (unsigned char *)d, crc - d) ? 0 : -2;
    free(d);
    return r;
}

/* ---- ZLIB (gzip) -------------------------------------------------------------------------- */

int FISISV_ZLIB_Compresser_buffer_GZIP_Name(unsigned char *dest, int *lg_dest, const unsigned char *src, int lg_src, const char *nom)
{
    z_stream z = {0};
    gz_header entete = {0};
    if (deflateInit2(&z, Z_DEFAULT_COMPRESSION, Z_DEFLATED, 31, 8, Z_DEFAULT_STRATEGY) != Z_OK)
        return -1;
    entete.name = (Bytef *)(nom ? nom : "");
    deflateSetHeader(&z, &entete);
    z.next_in = (Bytef *)src;
    z.avail_in = lg_src;
    z.next_out = dest;
    z.avail_out = *lg_dest;
    int r = deflate(&z, Z_FINISH);
    *lg_dest = z.total_out;
    deflateEnd(&z);
    return r == Z_STREAM_END ? 0 : -1;
}

int FISISV_ZLIB_Compresser_buffer_GZIP(unsigned char *dest, int *lg_dest, const unsigned char *src, int lg_src)
{
    return FISISV_ZLIB_Compresser_buffer_GZIP_Name(dest, lg_dest, src, lg_src, "");
}

/* La taille d'origine que gzip garde dans ses quatre derniers octets. */
int FISISV_ZLIB_Get_Taille_Decompressee_buffer_GZIP(const unsigned char *src, int lg)
{
    if (lg < 18)
        return 0;
    return src[lg - 4] | src[lg - 3] << 8 | src[lg - 2] << 16 | src[lg - 1] << 24;
}

int FISISV_ZLIB_Decompresser_buffer_GZIP(unsigned char *dest, int *lg_dest, const unsigned char *src, int lg_src)
{
    z_stream z = {0};
    if (inflateInit2(&z, 31) != Z_OK)
        return -1;
    z.next_in = (Bytef *)src;
    z.avail_in = lg_src;
    z.next_out = dest;
    z.avail_out = *lg_dest;
    int r = inflate(&z, Z_FINISH);
    *lg_dest = z.total_out;
    inflateEnd(&z);
    return r == Z_STREAM_END ? 0 : -1;
}

int FISISV_ZLIB_Compresser_GZIP(const char *fichier, const char *fichier_gz)
{
    char *e = chemin_unix(fichier), *s = chemin_unix(fichier_gz), tampon[16384];
    FILE *f = fopen(e, "rb");
    gzFile g = f ? gzopen(s, "wb") : NULL;
    size_t n;
    free(e);
    free(s);
    if (!g) {
        if (f)
            fclose(f);
        return -1;
    }
    while ((n = fread(tampon, 1, sizeof tampon, f)) > 0)
        gzwrite(g, tampon, (unsigned)n);
    fclose(f);
    return gzclose(g) == Z_OK ? 0 : -1;
}

/* Décompresse le fichier en place. */
long FISISV_ZLIB_Decompresser_GZIP(const char *fichier)
{
    char *chemin = chemin_unix(fichier), tampon[16384];
    gzFile g = gzopen(chemin, "rb");
    char *d = NULL;
    size_t lg = 0;
    int n;
    if (!g) {
        free(chemin);
        return -1;
    }
    while ((n = gzread(g, tampon, sizeof tampon)) > 0) {
        d = realloc(d, lg + n);
        memcpy(d + lg, tampon, n);
        lg += n;
    }
    gzclose(g);
    FILE *f = n < 0 ? NULL : fopen(chemin, "wb");
    free(chemin);
    if (f) {
        fwrite(d, 1, lg, f);
        fclose(f);
    }
    free(d);
    return f ? 0 : -1;
}
