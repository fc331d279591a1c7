/* Stand-in de FISISV32.DLL : le TLA (terminal lecteur applicatif), le lecteur portable de la carte
 * Vitale que le praticien emporte en visite. Sa mémoire est le fichier tla.txt du dossier des
 * cartes (dossier_cartes(), voir commun.c) : pas de fichier, le lecteur n'est pas un TLA. Chaque
 * fonction relit le fichier, et celles qui changent la mémoire du terminal le réécrivent (les
 * lignes de commentaire restent). Une ligne par groupe « numéro|champ|… » :
 *   70 l'identification du terminal (identifiant, version du logiciel, n° de série, type
 *     fonctionnel, entête FSE : la tranche de numérotation des factures, vide tant qu'elle n'est
 *     pas initialisée) ;
 *   71 un praticien mémorisé (n° de facturation, clé) ; les lignes qui suivent sont les siennes :
 *     les groupes de la carte Vitale de chaque bénéficiaire lu en visite (101 l'assuré, 104, 105,
 *     106…), chaque facture faite sur le terminal (72 : n° de FSE, critère de regroupement en
 *     lot, n° de facture TLA, date, régime, caisse, centre, suivi de ses groupes, de numéro 1000 et
 *     plus), chaque facture du poste de travail chargée (156 FSE, 166 DRE : critère, n° de
 *     facture, n° de facture TLA, NIR de l'assuré, date, part AMO, total, la facture et sa
 *     signature telles que le poste les a signées, 1 une fois sécurisée).
 * Une facture du poste chargée est sécurisée sur le terminal quand la carte Vitale de son assuré
 * y a été lue (un groupe 101 de même NIR chez le praticien) ; déchargée, elle rend un groupe 154
 * (164 pour une DRE) : la facture, critère, n° de facture, n° TLA, date, part AMO, total,
 * signature, que FISISV_TLA_SecuriserFacture achève sous la CPS en un groupe 150 (160) de la forme
 * des factures signées sur le poste (critère, n° de facture, date, part AMO, total, la facture, sa
 * signature). */
#define _GNU_SOURCE
#include "commun.h"
#include "fisisv32.h"

#include <openssl/evp.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define FICHIER "tla.txt"
#define PAS_UN_TLA 61569
#define ENTETE_NON_INITIALISEE 61522
#define STRUCTURE_INCORRECTE 0xF00C
#define TERMINAL 70
#define PRATICIEN 71

enum { I_IDENT, I_VERSION, I_SERIE, I_TYPE, I_ENTETE };
enum { P_CRITERE, P_FACTURE, P_NO_TLA, P_NIR, P_DATE, P_AMO, P_TOTAL, P_DONNEES, P_SIGNATURE, P_SECURISEE };

typedef struct {
    char *texte; /* un commentaire, gardé tel quel */
    Bloc b;      /* un groupe */
} Ligne;

static Ligne *memoire;
static int nb_lignes;
static Bloc *zone;
static int nb_zone;

static const char *champ(const Bloc *b, int i) { return b && i < b->nb ? b->champs[i] : ""; }

static void ajouter(Bloc *b, const char *texte) { ajouter_champ(b, texte, strlen(texte)); }

/* Ajoute aux blocs rendus une copie du groupe. */
static void rendre(const Bloc *src)
{
    Bloc *b = nouveau_bloc(src->type, 0);
    for (int i = 0; i < src->nb; i++)
        ajouter(b, src->champs[i]);
}

static void vider_memoire(void)
{
    for (int i = 0; i < nb_lignes; i++) {
        free(memoire[i].texte);
        vider_bloc(&memoire[i].b);
    }
    free(memoire);
    memoire = NULL, nb_lignes = 0;
}

/* Rend 0 quand le lecteur n'est pas un TLA (pas de fichier). */
static int lire_memoire(void)
{
    char chemin[4096], *ligne = NULL;
    size_t taille = 0;
    ssize_t lg;
    vider_memoire();
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), FICHIER);
    FILE *f = fopen(chemin, "r");
    if (!f)
        return 0;
    while ((lg = getline(&ligne, &taille, f)) > 0) {
        ligne[strcspn(ligne, "\r\n")] = 0;
        memoire = realloc(memoire, (nb_lignes + 1) * sizeof(Ligne));
        Ligne *l = &memoire[nb_lignes++];
        memset(l, 0, sizeof *l);
        if (ligne[0] < '0' || ligne[0] > '9') {
            l->texte = strdup(ligne);
            continue;
        }
        l->b.type = atoi(ligne);
        for (char *p = strchr(ligne, '|'), *q; p; p = q) {
            q = strchr(p + 1, '|');
            ajouter_champ(&l->b, p + 1, q ? (size_t)(q - p - 1) : strlen(p + 1));
        }
    }
    free(ligne);
    fclose(f);
    return 1;
}

static int ecrire_memoire(void)
{
    char chemin[4096];
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), FICHIER);
    FILE *f = fopen(chemin, "w");
    if (!f)
        return STRUCTURE_INCORRECTE;
    for (int i = 0; i < nb_lignes; i++) {
        if (memoire[i].texte) {
            fprintf(f, "%s\n", memoire[i].texte);
            continue;
        }
        fprintf(f, "%d", memoire[i].b.type);
        for (int j = 0; j < memoire[i].b.nb; j++)
            fprintf(f, "|%s", memoire[i].b.champs[j]);
        fputc('\n', f);
    }
    fclose(f);
    return 0;
}

static Bloc *identification(void)
{
    for (int i = 0; i < nb_lignes; i++)
        if (!memoire[i].texte && memoire[i].b.type == TERMINAL)
            return &memoire[i].b;
    return NULL;
}

/* La ligne du praticien (n° de facturation suivi de la clé), ou -1. */
static int praticien(const char *facturation)
{
    char id[64];
    for (int i = 0; i < nb_lignes; i++)
        if (!memoire[i].texte && memoire[i].b.type == PRATICIEN) {
            snprintf(id, sizeof id, "%s%s", champ(&memoire[i].b, 0), champ(&memoire[i].b, 1));
            if (facturation && strcmp(id, facturation) == 0)
                return i;
        }
    return -1;
}

/* La fin de la section du praticien qui commence à debut. */
static int fin_section(int debut)
{
    int i = debut + 1;
    while (i < nb_lignes && (memoire[i].texte || memoire[i].b.type != PRATICIEN))
        i++;
    return i;
}

static int est_pdt(int type) { return type == 156 || type == 166; }
static int est_facture_tla(int type) { return type == 72 || type >= 1000; }
static int est_beneficiaire(int type) { return type != TERMINAL && type != PRATICIEN && !est_pdt(type) && !est_facture_tla(type); }

/* Une facture du poste est sécurisée une fois la carte Vitale de son assuré lue sur le terminal. */
static int securisee(int debut, int fin, const Bloc *p)
{
    if (strcmp(champ(p, P_SECURISEE), "1") == 0)
        return 1;
    for (int i = debut; i < fin; i++)
        if (!memoire[i].texte && memoire[i].b.type == 101 && *champ(p, P_NIR) &&
            strcmp(champ(&memoire[i].b, 7), champ(p, P_NIR)) == 0)
            return 1;
    return 0;
}

static void supprimer(int i)
{
    free(memoire[i].texte);
    vider_bloc(&memoire[i].b);
    memmove(&memoire[i], &memoire[i + 1], (nb_lignes - i - 1) * sizeof(Ligne));
    nb_lignes--;
}

static Bloc *inserer(int pos, int type)
{
    memoire = realloc(memoire, (nb_lignes + 1) * sizeof(Ligne));
    memmove(&memoire[pos + 1], &memoire[pos], (nb_lignes - pos) * sizeof(Ligne));
    nb_lignes++;
    memset(&memoire[pos], 0, sizeof(Ligne));
    memoire[pos].b.type = type;
    return &memoire[pos].b;
}

static void ajouter_nombre(Bloc *b, long n)
{
    char t[24];
    snprintf(t, sizeof t, "%ld", n);
    ajouter(b, t);
}

static int compter(int debut, int fin, int type, int seulement_securisees)
{
    int n = 0;
    for (int i = debut + 1; i < fin; i++)
        if (!memoire[i].texte && memoire[i].b.type == type && (!seulement_securisees || securisee(debut, fin, &memoire[i].b)))
            n++;
    return n;
}

/* Le terminal : son identification et le nombre de praticiens mémorisés, puis pour chacun son n°
 * de facturation, sa clé et ce que le terminal tient pour lui (bénéficiaires, FSE faites sur le
 * TLA, FSE du poste chargées, sécurisées, partiellement sécurisées, DRE faites sur le TLA, DRE du
 * poste chargées, sécurisées, partiellement sécurisées). */
int FISISV_TLA_IdentifierTLA(const char *lecteur, const char *version)
{
    (void)lecteur, (void)version;
    vider_blocs();
    Bloc *id;
    if (!lire_memoire() || !(id = identification()))
        return PAS_UN_TLA;
    if (!*champ(id, I_ENTETE))
        return ENTETE_NON_INITIALISEE;
    int nb = 0;
    for (int i = 0; i < nb_lignes; i++)
        nb += !memoire[i].texte && memoire[i].b.type == PRATICIEN;
    Bloc *r = nouveau_bloc(id->type, 0);
    for (int j = 0; j <= I_ENTETE; j++)
        ajouter(r, champ(id, j));
    ajouter_nombre(r, nb);
    for (int i = 0; i < nb_lignes; i++)
        if (!memoire[i].texte && memoire[i].b.type == PRATICIEN) {
            int fin = fin_section(i), nb_ben = 0;
            for (int j = i + 1; j < fin; j++)
                nb_ben += !memoire[j].texte && memoire[j].b.type == 101;
            long n[] = {nb_ben, compter(i, fin, 72, 0), compter(i, fin, 156, 0), 0, compter(i, fin, 156, 1), 0,
                        compter(i, fin, 166, 0), 0, compter(i, fin, 166, 1)};
            Bloc *p = nouveau_bloc(PRATICIEN, 0);
            ajouter(p, champ(&memoire[i].b, 0));
            ajouter(p, champ(&memoire[i].b, 1));
            for (size_t k = 0; k < sizeof n / sizeof *n; k++)
                ajouter_nombre(p, n[k]);
        }
    return 0;
}

int FISISV_TLA_CommencerZoneEntree(void)
{
    for (int i = 0; i < nb_zone; i++)
        vider_bloc(&zone[i]);
    free(zone);
    zone = NULL, nb_zone = 0;
    return 0;
}

/* Le groupe vient en UTF-16 (il peut tenir des octets), de lg caractères. L'entête FSE (groupe
 * 200) est un champ binaire « A0 05 80 03 nnn » : la tranche est la valeur de l'étiquette 80 (le
 * code l'écrit Chr(128), que sa page de code peut faire « € »). Les autres groupes sont du texte. */
int FISISV_TLA_CompleterZoneEntree(const uint16_t *bloc, int lg)
{
    char *texte = calloc(3 * (size_t)lg + 1, 1), *t = texte;
    for (int i = 0; bloc && i < lg; i++)
        if (bloc[i] < 0x80)
            *t++ = (char)bloc[i];
        else if (bloc[i] < 0x800)
            *t++ = (char)(0xC0 | bloc[i] >> 6), *t++ = (char)(0x80 | (bloc[i] & 0x3F));
        else
            *t++ = (char)(0xE0 | bloc[i] >> 12), *t++ = (char)(0x80 | (bloc[i] >> 6 & 0x3F)), *t++ = (char)(0x80 | (bloc[i] & 0x3F));
    int type = atoi(texte), r = 0;
    if (type <= 0) {
        free(texte);
        return STRUCTURE_INCORRECTE;
    }
    zone = realloc(zone, (nb_zone + 1) * sizeof(Bloc));
    Bloc *z = &zone[nb_zone++];
    memset(z, 0, sizeof *z);
    if (type != 200)
        tampon_en_bloc(texte, z);
    else {
        z->type = 200, r = STRUCTURE_INCORRECTE;
        for (int i = 10; i + 1 < lg; i++)
            if ((bloc[i] == 0x80 || bloc[i] == 0x20AC) && i + 2 + bloc[i + 1] <= lg) {
                char valeur[256];
                int n = bloc[i + 1] < sizeof valeur ? bloc[i + 1] : 0;
                for (int k = 0; k < n; k++)
                    valeur[k] = (char)bloc[i + 2 + k];
                ajouter_champ(z, valeur, n);
                r = 0;
                break;
            }
    }
    free(texte);
    return r;
}

static const Bloc *groupe_zone(int type1, int type2)
{
    for (int i = 0; i < nb_zone; i++)
        if (zone[i].type == type1 || zone[i].type == type2)
            return &zone[i];
    return NULL;
}

/* Écrit l'entête FSE de la zone (groupe 200) dans le terminal. */
int FISISV_TLA_ChargerDonneesTLA(const char *lecteur)
{
    (void)lecteur;
    const Bloc *g = groupe_zone(200, 200);
    Bloc *id;
    if (!lire_memoire() || !(id = identification()))
        return PAS_UN_TLA;
    if (!g || !g->nb)
        return STRUCTURE_INCORRECTE;
    while (id->nb <= I_ENTETE)
        ajouter(id, "");
    free(id->champs[I_ENTETE]);
    id->champs[I_ENTETE] = strdup(g->champs[0]);
    return ecrire_memoire();
}

/* Le code porteur, le terminal et la section du praticien (-1 s'il n'y est pas). */
static int ouvrir(const char *code_porteur, const char *facturation, int *debut)
{
    int r = verifier_cps(code_porteur);
    vider_blocs();
    if (r)
        return r;
    if (!lire_memoire() || !identification())
        return PAS_UN_TLA;
    *debut = praticien(facturation);
    return 0;
}

/* Les groupes de la carte Vitale de chaque bénéficiaire lu sur le terminal pour le praticien. */
int FISISV_TLA_DechargerBeneficiaires(const char *cps, const char *lecteur, const char *code_porteur, const char *facturation)
{
    int debut = -1, r = ouvrir(code_porteur, facturation, &debut);
    (void)cps, (void)lecteur;
    for (int i = debut + 1, fin = debut < 0 ? 0 : fin_section(debut); !r && i < fin; i++)
        if (!memoire[i].texte && est_beneficiaire(memoire[i].b.type))
            rendre(&memoire[i].b);
    return r;
}

/* Un groupe 72 par facture faite sur le terminal pour le praticien. */
int FISISV_TLA_DechargerFseTLA(const char *cps, const char *lecteur, const char *code_porteur, const char *facturation)
{
    int debut = -1, r = ouvrir(code_porteur, facturation, &debut);
    (void)cps, (void)lecteur;
    for (int i = debut + 1, fin = debut < 0 ? 0 : fin_section(debut); !r && i < fin; i++)
        if (!memoire[i].texte && memoire[i].b.type == 72)
            rendre(&memoire[i].b);
    return r;
}

int FISISV_TLA_DechargerFseTLA_NC(const char *cps, const char *lecteur, const char *code_porteur, const char *facturation)
{
    return FISISV_TLA_DechargerFseTLA(cps, lecteur, code_porteur, facturation);
}

/* La facture de la zone (groupe 73 : critère, organisme destinataire, n° de FSE) traduite en
 * groupes de FSE : 6 (son critère de regroupement en lot), puis ses groupes tenus par le terminal. */
int FISISV_TLA_TraduireFSE(void)
{
    const Bloc *g = groupe_zone(73, 73);
    vider_blocs();
    if (!g || !lire_memoire())
        return STRUCTURE_INCORRECTE;
    for (int i = 0; i < nb_lignes; i++)
        if (!memoire[i].texte && memoire[i].b.type == 72 && strcmp(champ(&memoire[i].b, 0), champ(g, 2)) == 0) {
            ajouter(nouveau_bloc(6, 0), champ(g, 0));
            for (int j = i + 1; j < nb_lignes && (memoire[j].texte || memoire[j].b.type >= 1000); j++)
                if (!memoire[j].texte)
                    rendre(&memoire[j].b);
            return 0;
        }
    return STRUCTURE_INCORRECTE;
}

/* Efface du terminal, pour le praticien, les bénéficiaires (BEN : les factures du poste de leurs
 * assurés restent sécurisées), les factures du poste (PDT) ou les factures faites sur le TLA. */
int FISISV_TLA_EffacerTLA(const char *cps, const char *lecteur, const char *code_porteur, const char *facturation, const char *type)
{
    int debut = -1, r = ouvrir(code_porteur, facturation, &debut);
    int (*a_effacer)(int) = !type ? NULL : strcmp(type, "BEN") == 0 ? est_beneficiaire : strcmp(type, "PDT") == 0 ? est_pdt :
                            strcmp(type, "TLA") == 0 ? est_facture_tla : NULL;
    (void)cps, (void)lecteur;
    if (r || debut < 0)
        return r;
    if (!a_effacer)
        return STRUCTURE_INCORRECTE;
    int fin = fin_section(debut);
    for (int i = debut + 1; a_effacer == est_beneficiaire && i < fin; i++)
        if (!memoire[i].texte && est_pdt(memoire[i].b.type) && securisee(debut, fin, &memoire[i].b)) {
            while (memoire[i].b.nb <= P_SECURISEE)
                ajouter(&memoire[i].b, "");
            free(memoire[i].b.champs[P_SECURISEE]);
            memoire[i].b.champs[P_SECURISEE] = strdup("1");
        }
    for (int i = fin - 1; i > debut; i--)
        if (!memoire[i].texte && a_effacer(memoire[i].b.type))
            supprimer(i);
    return ecrire_memoire();
}

/* Le NIR de l'assuré de la facture signée (le groupe 1130 de la facture, en base64). */
static void nir_facture(const char *donnees, char *nir, size_t lg)
{
    size_t n = strlen(donnees);
    unsigned char *texte = calloc(n + 4, 1);
    *nir = 0;
    if (EVP_DecodeBlock(texte, (const unsigned char *)donnees, (int)n) > 0)
        for (char *l = (char *)texte; l && *l; l = strchr(l, '\n') ? strchr(l, '\n') + 1 : NULL)
            if (atoi(l) == 1130) {
                Bloc b = {0};
                tampon_en_bloc(l, &b);
                snprintf(nir, lg, "%s", champ(&b, 1));
                vider_bloc(&b);
                break;
            }
    free(texte);
}

/* Charge dans le terminal, pour le praticien, les factures signées de la zone (FSE, puis DRE) :
 * chacune prend le n° suivant de la tranche du terminal et revient en groupe 156 (166 une DRE). */
int FISISV_TLA_ChargerFacturesPdT(const char *lecteur, const char *facturation)
{
    (void)lecteur;
    Bloc *id;
    vider_blocs();
    if (!lire_memoire() || !(id = identification()))
        return PAS_UN_TLA;
    if (!*champ(id, I_ENTETE))
        return ENTETE_NON_INITIALISEE;
    if (!nb_zone || !facturation || strlen(facturation) < 2)
        return STRUCTURE_INCORRECTE;
    long tranche = atol(champ(id, I_ENTETE)) * 1000000L, dernier = tranche;
    for (int i = 0; i < nb_lignes; i++)
        if (!memoire[i].texte && (est_pdt(memoire[i].b.type) || memoire[i].b.type == 72) &&
            atol(champ(&memoire[i].b, P_NO_TLA)) / 1000000L == tranche / 1000000L && atol(champ(&memoire[i].b, P_NO_TLA)) > dernier)
            dernier = atol(champ(&memoire[i].b, P_NO_TLA));
    int debut = praticien(facturation);
    if (debut < 0) {
        Bloc *p = inserer(debut = nb_lignes, PRATICIEN);
        ajouter_champ(p, facturation, strlen(facturation) - 1);
        ajouter(p, facturation + strlen(facturation) - 1);
    }
    for (int k = 0; k < nb_zone; k++) {
        const Bloc *f = &zone[k];
        char nir[32], no[24];
        if (f->nb < 7)
            return STRUCTURE_INCORRECTE;
        nir_facture(champ(f, 5), nir, sizeof nir);
        snprintf(no, sizeof no, "%ld", ++dernier);
        Bloc *l = inserer(fin_section(debut), f->type == 161 || (f->type >= 162 && f->type <= 166) ? 166 : 156);
        const char *champs[] = {champ(f, 0), champ(f, 1), no, nir, champ(f, 2), champ(f, 3), champ(f, 4), champ(f, 5), champ(f, 6), ""};
        for (size_t i = 0; i < sizeof champs / sizeof *champs; i++)
            ajouter(l, champs[i]);
        rendre(l);
    }
    return ecrire_memoire();
}

/* La facture du poste de la zone (groupe 156 ou 166), si le terminal l'a sécurisée : groupe 154
 * (164 une DRE). Rien quand elle n'y a pas été sécurisée : elle est à recharger. */
int FISISV_TLA_DechargerFacturesPdT(const char *cps, const char *lecteur, const char *code_porteur, const char *facturation)
{
    const Bloc *g = groupe_zone(156, 166);
    int debut = -1, r = ouvrir(code_porteur, facturation, &debut);
    (void)cps, (void)lecteur;
    for (int i = debut + 1, fin = debut < 0 ? 0 : fin_section(debut); !r && g && i < fin; i++) {
        const Bloc *p = &memoire[i].b;
        if (!memoire[i].texte && p->type == g->type && strcmp(champ(p, P_NO_TLA), champ(g, P_NO_TLA)) == 0) {
            if (securisee(debut, fin, p)) {
                Bloc *s = nouveau_bloc(p->type == 166 ? 164 : 154, 0);
                const int ordre[] = {P_DONNEES, P_CRITERE, P_FACTURE, P_NO_TLA, P_DATE, P_AMO, P_TOTAL, P_SIGNATURE};
                for (size_t k = 0; k < sizeof ordre / sizeof *ordre; k++)
                    ajouter(s, champ(p, ordre[k]));
            }
            break;
        }
    }
    return g ? r : STRUCTURE_INCORRECTE;
}

/* Achève sous la CPS du praticien une facture sécurisée sur le terminal (groupe 154 ou 164 de la
 * zone, de son critère de regroupement) : groupe 150 (160 une DRE), comme une facture signée sur
 * le poste. */
int FISISV_TLA_SecuriserFacture(const char *cps, const char *lecteur, const char *code_porteur, const char *situation, const char *facturation)
{
    const Bloc *g = groupe_zone(154, 164);
    (void)cps, (void)lecteur, (void)situation;
    int r = verifier_cps(code_porteur);
    vider_blocs();
    if (r)
        return r;
    if (!g || g->nb < 8 || !facturation || strlen(champ(g, 1)) < 11 || strncmp(champ(g, 1) + 2, facturation, 9) != 0)
        return STRUCTURE_INCORRECTE;
    Bloc *b = nouveau_bloc(g->type == 164 ? 160 : 150, 0);
    const int ordre[] = {1, 2, 4, 5, 6, 0, 7};
    for (size_t k = 0; k < sizeof ordre / sizeof *ordre; k++)
        ajouter(b, champ(g, ordre[k]));
    return 0;
}
