/* Stand-in de FISISV32.DLL (l'API SESAM-Vitale et son lecteur de cartes) pour TransCAM sous
 * Mono. Le lecteur est un appareil : ici les cartes Vitale et CPS et la configuration du lecteur
 * sont lues dans des fichiers que le testeur modifie (dossier_cartes(), voir commun.c) :
 *   vitale.txt   la carte Vitale dans le lecteur (pas de fichier : pas de carte) ;
 *   cps.txt      la carte CPS, avec la ligne « code=… » de son code porteur ;
 *   lecteur.txt  les blocs 60 et 61 de la configuration du lecteur.
 * Une ligne par bloc : « numéro|champ|champ|… » ; les lignes vides et celles qui commencent par #
 * sont ignorées. Les blocs lus sont rendus un à un par FISISV_RecupStruct, dans la forme que le
 * code VB découpe (InterfaceSSV.SSVBuffer2Bloc) : « 000101<#F>champ<#F>champ<#F> ». Les fonctions
 * DATABLOC construisent et relisent les blocs de cette même forme. Le référentiel SRT est dans
 * fisisv32_srt.c. */
#include "commun.h"
#include "fisisv32.h"

#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define SEPARATEUR "<#F>"
#define VERSION_FISISV32 33370 /* 3.70 : la version que le code demande au démarrage */

/* Codes que le code VB attend (vbcartevitale.controle_erreur_lecture_vitale, Mmain). */
#define CPS_ABSENTE 61441
#define CODE_PORTEUR_ERRONE 61443
#define VITALE_ABSENTE 61457
#define LECTEUR_SANS_REPONSE 0x800C
#define FICHIER_INTROUVABLE 0xF00F /* l'application à charger dans le lecteur */
#define SRT_INITIALISE 54784
#define STS_INITIALISE 54896
#define BLOC_INEXISTANT (-1)
#define FIN_DES_BLOCS (-4) /* après le dernier bloc : ce qui arrête les boucles (ssvfse, Transmit, TrapError) */

Bloc *blocs;  /* résultat de la dernière lecture, rendu par FISISV_RecupStruct */
int nb_blocs;
static Bloc databloc; /* bloc en cours de construction par les fonctions DATABLOC */

void vider_bloc(Bloc *b)
{
    for (int i = 0; i < b->nb; i++)
        free(b->champs[i]);
    free(b->champs);
    b->champs = NULL;
    b->nb = 0;
}

void ajouter_champ(Bloc *b, const char *texte, size_t lg)
{
    b->champs = realloc(b->champs, (b->nb + 1) * sizeof(char *));
    b->champs[b->nb++] = strndup(texte, lg);
}

void vider_blocs(void)
{
    for (int i = 0; i < nb_blocs; i++)
        vider_bloc(&blocs[i]);
    free(blocs);
    blocs = NULL;
    nb_blocs = 0;
}

/* « 000101<#F>a<#F>b<#F> » ; un bloc sans champ donne « 000105<#F> ». */
char *bloc_en_tampon(const Bloc *b)
{
    size_t lg = 7 + strlen(SEPARATEUR);
    for (int i = 0; i < b->nb; i++)
        lg += strlen(b->champs[i]) + strlen(SEPARATEUR);
    char *r = malloc(lg);
    sprintf(r, "%06d", b->type);
    for (int i = 0; i < b->nb; i++)
        strcat(strcat(r, SEPARATEUR), b->champs[i]);
    return strcat(r, SEPARATEUR);
}

/* L'inverse : le texte après le dernier séparateur est ignoré, comme dans SSVBuffer2Bloc. */
void tampon_en_bloc(const char *t, Bloc *b)
{
    const char *p = strstr(t, SEPARATEUR), *q;
    vider_bloc(b);
    b->type = atoi(t);
    while (p && (q = strstr(p + strlen(SEPARATEUR), SEPARATEUR))) {
        p += strlen(SEPARATEUR);
        ajouter_champ(b, p, q - p);
        p = q;
    }
}

/* Lit un fichier de cartes dans la liste des blocs, vidée d'abord ; rend 0 s'il n'existe pas.
 * Le code porteur (ligne « code=… ») va dans code s'il est demandé. */
int lire_fichier(const char *nom, char *code, size_t lg_code)
{
    char chemin[4096], ligne[8192];
    vider_blocs();
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), nom);
    FILE *f = fopen(chemin, "r");
    if (!f)
        return 0;
    while (fgets(ligne, sizeof ligne, f)) {
        ligne[strcspn(ligne, "\r\n")] = 0;
        if (code && strncmp(ligne, "code=", 5) == 0) {
            size_t n = strnlen(ligne + 5, lg_code - 1);
            memcpy(code, ligne + 5, n);
            code[n] = 0;
            continue;
        }
        if (ligne[0] < '0' || ligne[0] > '9')
            continue;
        blocs = realloc(blocs, (nb_blocs + 1) * sizeof(Bloc));
        Bloc *b = &blocs[nb_blocs++];
        b->type = atoi(ligne);
        b->nb = 0;
        b->champs = NULL;
        for (char *p = strchr(ligne, '|'), *q; p; p = q) {
            q = strchr(p + 1, '|');
            ajouter_champ(b, p + 1, q ? (size_t)(q - p - 1) : strlen(p + 1));
        }
    }
    fclose(f);
    return 1;
}

/* La CPS doit être dans le lecteur et son code porteur vérifié. Comme une carte, elle le reste
 * une fois le bon code donné : un mauvais code ou son retrait la verrouillent, et un code vide ou
 * commençant par Chr(0) (le code déjà donné) ne passe que sur une carte déverrouillée. Cet état est
 * celui du processus, que partagent les stand-ins qui lisent la carte (FISISV32, SSVW32, le module
 * PKCS#11) : la variable d'environnement TRANSCAM_CPS_DEVERROUILLEE (1 ou 0). */
int verifier_cps(const char *code_porteur)
{
    char code[64] = "";
    const char *etat;
    if (!lire_fichier("cps.txt", code, sizeof code)) {
        setenv("TRANSCAM_CPS_DEVERROUILLEE", "0", 1);
        return CPS_ABSENTE;
    }
    if (code_porteur && code_porteur[0])
        setenv("TRANSCAM_CPS_DEVERROUILLEE", strcmp(code_porteur, code) == 0 ? "1" : "0", 1);
    etat = getenv("TRANSCAM_CPS_DEVERROUILLEE");
    if (!etat || strcmp(etat, "1") != 0) {
        vider_blocs();
        return CODE_PORTEUR_ERRONE;
    }
    return 0;
}

/* Ajoute à la liste des blocs rendus un bloc de nb champs vides. */
Bloc *nouveau_bloc(int type, int nb)
{
    blocs = realloc(blocs, (nb_blocs + 1) * sizeof(Bloc));
    Bloc *b = &blocs[nb_blocs++];
    b->type = type;
    b->nb = 0;
    b->champs = NULL;
    while (nb-- > 0)
        ajouter_champ(b, "", 0);
    return b;
}

/* ---- version et initialisation ----------------------------------------------------------- */

int FISISV_VersionNumber(void) { return VERSION_FISISV32; }

int FISISV_TermLIB(void)
{
    vider_blocs();
    vider_bloc(&databloc);
    return 0;
}

int FISISV_SRT_InitLIB(int convention) { (void)convention; return SRT_INITIALISE; }

int FISISV_SRT_TermLIB(void) { return 0; }

int FISISV_STS_InitLIB(void) { return STS_INITIALISE; }

/* ---- lecteur et cartes ------------------------------------------------------------------ */

int FISISV_LireConfiguration(void)
{
    return lire_fichier("lecteur.txt", NULL, 0) ? 0 : LECTEUR_SANS_REPONSE;
}

/* Charge dans le lecteur l'application d'un fichier : un fichier qui ne s'ouvre pas est refusé. */
int FISISV_ChargerApplication(const char *lecteur, const char *type, const char *version, const char *fichier)
{
    char *chemin = chemin_unix(fichier);
    FILE *f = fopen(chemin, "rb");
    (void)lecteur, (void)type, (void)version;
    free(chemin);
    if (!f)
        return FICHIER_INTROUVABLE;
    fclose(f);
    return 0;
}

int FISISV_LireDroitsVitale(const char *ressource_ps, const char *ressource_lecteur,
                            const char *code_porteur, const char *date_jour)
{
    (void)ressource_ps, (void)ressource_lecteur, (void)date_jour;
    int r = verifier_cps(code_porteur);
    if (r)
        return r;
    return lire_fichier("vitale.txt", NULL, 0) ? 0 : VITALE_ABSENTE;
}

int FISISV_LireCartePS(const char *lecteur_cps, const char *lecteur_vitale, const char *code_porteur)
{
    (void)lecteur_cps, (void)lecteur_vitale;
    return verifier_cps(code_porteur);
}

int FISISV_TestPresenceCPS(const char *lecteur)
{
    char chemin[4096];
    (void)lecteur;
    snprintf(chemin, sizeof chemin, "%s/cps.txt", dossier_cartes());
    FILE *f = fopen(chemin, "r");
    if (f)
        fclose(f);
    return f ? 0 : CPS_ABSENTE;
}

/* Date et heure du lecteur, AAAAMMJJhhmm. */
int FISISV_LireDateLecteur(const char *lecteur, char *tampon, int lg)
{
    char d[16];
    time_t t = time(NULL);
    (void)lecteur;
    strftime(d, sizeof d, "%Y%m%d%H%M", localtime(&t));
    copier_chaine(tampon, lg, d);
    return 0;
}

/* Le lecteur suit l'horloge de la machine. */
int FISISV_MajDateLecteur(const char *lecteur, const char *tampon, int lg)
{
    (void)lecteur, (void)tampon, (void)lg;
    return 0;
}

int FISISV_RecupStruct(int indice, char *tampon, int lg)
{
    if (indice < 0 || indice >= nb_blocs)
        return FIN_DES_BLOCS;
    char *t = bloc_en_tampon(&blocs[indice]);
    copier_chaine(tampon, lg, t);
    free(t);
    return blocs[indice].type;
}

/* ---- DATABLOC ----------------------------------------------------------------------------- */

int FISISV_DATABLOC_Creer(int type)
{
    vider_bloc(&databloc);
    databloc.type = type;
    return 0;
}

int FISISV_DATABLOC_AjouterChamp(const char *champ)
{
    ajouter_champ(&databloc, champ ? champ : "", champ ? strlen(champ) : 0);
    return 0;
}

int FISISV_DATABLOC_AjouterChampBinaire(const char *champ, int lg)
{
    ajouter_champ(&databloc, champ ? champ : "", champ && lg > 0 ? strnlen(champ, lg) : 0);
    return 0;
}

int FISISV_DATABLOC_RecupererBufferSSV(char *tampon, int lg)
{
    char *t = bloc_en_tampon(&databloc);
    int r = (int)strlen(t) < lg ? 0 : BLOC_INEXISTANT;
    copier_chaine(tampon, lg, t);
    free(t);
    return r;
}

int FISISV_DATABLOC_RecupererBufferVB(char *tampon, int lg)
{
    return FISISV_DATABLOC_RecupererBufferSSV(tampon, lg);
}

int FISISV_DATABLOC_ChargerBufferSSV(const char *tampon)
{
    if (!tampon)
        return BLOC_INEXISTANT;
    tampon_en_bloc(tampon, &databloc);
    return 0;
}
