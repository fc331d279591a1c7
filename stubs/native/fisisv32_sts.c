/* Stand-in de FISISV32.DLL : les services de tarification de la part complémentaire (STS). Les
 * règles sont le fichier sts.txt du dossier des cartes (dossier_cartes(), voir commun.c), relu à
 * chaque appel. La zone d'entrée tient les groupes de la carte et de la facture que le code y met
 * (FISISV_STS_CompleterZoneEntree) ; la tarification calcule la part de l'organisme complémentaire
 * de chaque acte (groupes 1610 NGAP, 1620 et 1630 CCAM) par la règle de cet organisme (numéro du
 * groupe 107 de la carte, sinon la règle sans organisme) et rend, dans l'ordre :
 *   1450 identification et version du module ;
 *   chaque groupe d'acte, sa part complémentaire en centimes remplie (champ 14 du 1610, 9 des
 *   1620 et 1630) ;
 *   3710 la formule de l'acte : numéro de l'acte, formule, taux ;
 *   3720 la formule de la facture : formule, taux, total de la part complémentaire ;
 *   3750 un diagnostic (code, libellé, acte) quand aucune règle ne s'applique.
 * Formules : TM, le ticket modérateur (base de remboursement - part AMO) × taux ; FR, les frais
 * réels (montant - part AMO) × taux. */
#include "commun.h"
#include "fisisv32.h"

#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define FICHIER "sts.txt"
#define STS_VERSION 3780
#define PAS_DE_REGLE 0xD003

enum { T_VERSION = 1, T_REGLE };
enum { R_ORGANISME, R_FORMULE, R_TAUX, R_LIBELLE };

static Bloc *regles;
static int nb_regles;
static Bloc *zone;
static int nb_zone;

static const char *champ(const Bloc *b, int i) { return b && i < b->nb ? b->champs[i] : ""; }

static void lire_regles(void)
{
    for (int i = 0; i < nb_regles; i++)
        vider_bloc(&regles[i]);
    free(regles);
    lire_fichier(FICHIER, NULL, 0);
    regles = blocs, nb_regles = nb_blocs;
    blocs = NULL, nb_blocs = 0;
}

static Bloc *ligne(int table, const char *organisme)
{
    for (int i = 0; i < nb_regles; i++)
        if (regles[i].type == table && (!organisme || strcmp(champ(&regles[i], R_ORGANISME), organisme) == 0))
            return &regles[i];
    return NULL;
}

int FISISV_STS_CommencerZoneEntree(void)
{
    for (int i = 0; i < nb_zone; i++)
        vider_bloc(&zone[i]);
    free(zone);
    zone = NULL, nb_zone = 0;
    return 0;
}

int FISISV_STS_CompleterZoneEntree(const char *bloc, int lg)
{
    (void)lg;
    if (!bloc)
        return PAS_DE_REGLE;
    zone = realloc(zone, (nb_zone + 1) * sizeof(Bloc));
    memset(&zone[nb_zone], 0, sizeof(Bloc));
    tampon_en_bloc(bloc, &zone[nb_zone++]);
    return 0;
}

/* Identification du module, version du module, version des tables, variante, commentaire. */
int FISISV_STS_LireVersion(void)
{
    lire_regles();
    Bloc *v = nouveau_bloc(STS_VERSION, 0), *l = ligne(T_VERSION, NULL);
    for (int j = 0; j < 5; j++)
        ajouter_champ(v, champ(l, j), strlen(champ(l, j)));
    return 0;
}

static void ajouter_nombre(Bloc *b, long n)
{
    char t[24];
    snprintf(t, sizeof t, "%ld", n);
    ajouter_champ(b, t, strlen(t));
}

/* La part complémentaire des actes de la zone (tous, ou celui de rang seul s'il est donné). */
static int tarifer(int seul)
{
    lire_regles();
    vider_blocs();
    const char *organisme = "";
    for (int i = 0; i < nb_zone; i++)
        if (zone[i].type == 107 && *champ(&zone[i], 0))
            organisme = champ(&zone[i], 0);
    Bloc *r = ligne(T_REGLE, organisme), *v = ligne(T_VERSION, NULL);
    if (!r)
        r = ligne(T_REGLE, "");
    Bloc *m = nouveau_bloc(1450, 0);
    ajouter_champ(m, champ(v, 0), strlen(champ(v, 0)));
    ajouter_champ(m, champ(v, 1), strlen(champ(v, 1)));
    if (!r) {
        Bloc *d = nouveau_bloc(3750, 0);
        ajouter_champ(d, "3STS", 4);
        ajouter_champ(d, "Aucune règle de tarification pour cet organisme complémentaire", strlen("Aucune règle de tarification pour cet organisme complémentaire"));
        ajouter_champ(d, "", 0);
        return 0;
    }
    long taux = atol(champ(r, R_TAUX)), total = 0;
    int frais_reels = strcmp(champ(r, R_FORMULE), "FR") == 0;
    for (int i = 0; i < nb_zone; i++) {
        const Bloc *g = &zone[i];
        /* Les champs du montant, de la base, de la part AMO et de la part complémentaire. */
        int montant = g->type == 1610 ? 5 : g->type == 1620 ? 3 : 4, base = g->type == 1610 ? 11 : 6;
        int amo = g->type == 1610 ? 13 : 8, comp = g->type == 1610 ? 14 : 9;
        if ((g->type != 1610 && g->type != 1620 && g->type != 1630) || (seul > 0 && atoi(champ(g, 0)) != seul))
            continue;
        long part = (atol(champ(g, frais_reels ? montant : base)) - atol(champ(g, amo))) * taux / 100;
        if (part < 0)
            part = 0;
        if (part > atol(champ(g, montant)) - atol(champ(g, amo)))
            part = atol(champ(g, montant)) - atol(champ(g, amo));
        total += part;
        Bloc *a = nouveau_bloc(g->type, 0);
        for (int j = 0; j < g->nb || j <= comp; j++) {
            if (j == comp) {
                char t[24];
                snprintf(t, sizeof t, "%ld", part);
                ajouter_champ(a, t, strlen(t));
            } else
                ajouter_champ(a, champ(g, j), strlen(champ(g, j)));
        }
        Bloc *f = nouveau_bloc(3710, 0);
        ajouter_champ(f, champ(g, 0), strlen(champ(g, 0)));
        ajouter_champ(f, champ(r, R_FORMULE), strlen(champ(r, R_FORMULE)));
        ajouter_nombre(f, taux);
    }
    Bloc *f = nouveau_bloc(3720, 0);
    ajouter_champ(f, champ(r, R_FORMULE), strlen(champ(r, R_FORMULE)));
    ajouter_nombre(f, taux);
    ajouter_nombre(f, total);
    return 0;
}

int FISISV_STS_Tarification(const char *motif)
{
    (void)motif;
    return tarifer(0);
}

/* L'assistance calcule de même, pour l'acte de rang portée ou, à 0, pour toute la facture. */
int FISISV_STS_Assistance(const char *motif, int portee)
{
    (void)motif;
    return tarifer(portee);
}
