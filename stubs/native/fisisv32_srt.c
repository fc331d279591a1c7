/* Stand-in de FISISV32.DLL : le référentiel SRT (la CCAM, ses tarifs et ses règles). Le
 * référentiel est le fichier referentiel.txt du dossier des cartes (dossier_cartes(), voir
 * commun.c), relu à chaque appel ; chaque fonction calcule sa réponse de ce fichier et des groupes
 * que le code a mis dans la zone d'entrée (FISISV_SRT_CompleterZoneEntree). Les réponses sont des
 * groupes rendus un à un par FISISV_RecupStruct (fisisv32.c), dans les types que le code lit :
 *   3110 code d'activité, 3111 nombre, 3112 libellé, 3113 date AAAAMMJJ, 3114 taux (millièmes),
 *   3116 O/N, 3117 montant en centimes, 3118 code de regroupement, 3130 date d'une modification,
 *   3411 prix unitaire d'une ligne (règle C-Pu), 3920 résultat d'une recherche.
 * Codes d'erreur : 9001 acte inconnu, 9002 activité ou phase inconnue, D002 donnée inconnue du
 * référentiel, D003 pas de valeur à la date de référence, D010 contrôle refusé (la règle n'est pas
 * respectée). Une modification (FISISV_SRT_ModifierDonnee : la zone tient la clé, son premier
 * groupe, puis la nouvelle valeur, son dernier groupe) vaut dès sa date d'effet pour la donnée et
 * la clé : la consultation rend sa valeur suivie d'un groupe 3130 (la date d'effet). Elle est gardée
 * en mémoire jusqu'à FISISV_SRT_SauvegarderReferentiel, qui l'écrit dans le fichier (table 9) ;
 * FISISV_SRT_AnnulerModification défait celles de la donnée et de la clé. */
#define _GNU_SOURCE
#include "commun.h"
#include "fisisv32.h"

#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

#define FICHIER "referentiel.txt"
#define SRT_VERSION 3600            /* groupe des versions du référentiel (mInfos) */
#define SRT_RESULTAT_RECHERCHE 3920 /* SSVTypTB_Resultat_Recherche */
#define SRT_REGROUPEMENT 3911       /* SSVTypTB_CodeRegroupementActeCCAM */
#define ACTE_INCONNU 0x9001
#define ACTIVITE_INCONNUE 0x9002
#define DONNEE_INCONNUE 0xD002
#define PAS_DE_VALEUR 0xD003
#define CONTROLE_REFUSE 0xD010

/* Tables du fichier (le numéro qui commence chaque ligne). */
enum { T_VERSION = 1, T_ACTE, T_TARIF, T_MODIFICATEUR, T_INCOMPATIBLE, T_REGROUPEMENT, T_ASSOCIATION, T_ACTIVITE_LIBELLE, T_MODIFICATION };
/* Champs d'une modification (9) : donnée, clé, date d'effet, valeur… */
enum { M_DONNEE, M_CLE, M_DATE, M_VALEUR };
/* Champs d'un acte (2) et d'un tarif (3). */
enum { A_CODE, A_COURT, A_LONG, A_DEBUT, A_FIN, A_PRISE_EN_CHARGE, A_ENTENTE, A_SPECIALITES, A_MOTS_CLES, A_ARBORESCENCE, A_NOTE };
enum { T_ACTE_CODE, T_ACTIVITE, T_PHASE, T_PRIX, T_REGROUPE, T_MODIFICATEURS };

static Bloc *ref;  /* lignes du référentiel */
static int nb_ref;
static Bloc *groupes; /* zone d'entrée : ses groupes, dans l'ordre */
static int nb_groupes;
static Bloc *modifs;  /* modifications pas encore sauvegardées */
static int nb_modifs;

static const char *champ(const Bloc *b, int i) { return b && i < b->nb ? b->champs[i] : ""; }

/* Relit le référentiel ; les blocs de la dernière réponse sont vidés (ils vont être remplacés). */
static void lire_referentiel(void)
{
    for (int i = 0; i < nb_ref; i++)
        vider_bloc(&ref[i]);
    free(ref);
    lire_fichier(FICHIER, NULL, 0);
    ref = blocs, nb_ref = nb_blocs;
    blocs = NULL, nb_blocs = 0;
}

static Bloc *groupe_entree(int type, int rang)
{
    for (int i = 0; i < nb_groupes; i++)
        if (groupes[i].type == type && rang-- == 0)
            return &groupes[i];
    return NULL;
}


/* Le tarif de l'acte pour l'activité et la phase (NULL : la première ligne de l'acte). */
static Bloc *tarif(const char *code, const char *activite, const char *phase)
{
    for (int i = 0; i < nb_ref; i++)
        if (ref[i].type == T_TARIF && strcmp(champ(&ref[i], T_ACTE_CODE), code) == 0
            && (!activite || strcmp(champ(&ref[i], T_ACTIVITE), activite) == 0)
            && (!phase || strcmp(champ(&ref[i], T_PHASE), phase) == 0))
            return &ref[i];
    return NULL;
}

static Bloc *ligne(int table, const char *code)
{
    for (int i = 0; i < nb_ref; i++)
        if (ref[i].type == table && strcmp(champ(&ref[i], 0), code) == 0)
            return &ref[i];
    return NULL;
}

static Bloc *acte(const char *code) { return ligne(T_ACTE, code); }
static Bloc *modificateur(const char *code) { return ligne(T_MODIFICATEUR, code); }

static int en_vigueur(const Bloc *a, const char *date)
{
    return strncmp(champ(a, A_DEBUT), date, 8) <= 0 && (!*champ(a, A_FIN) || strncmp(date, champ(a, A_FIN), 8) <= 0);
}

static Bloc *reponse(int type, const char *valeur)
{
    Bloc *b = nouveau_bloc(type, 0);
    ajouter_champ(b, valeur, strlen(valeur));
    return b;
}

/* ---- zone d'entrée ------------------------------------------------------------------------ */

int FISISV_SRT_CommencerZoneEntree(void)
{
    for (int i = 0; i < nb_groupes; i++)
        vider_bloc(&groupes[i]);
    free(groupes);
    groupes = NULL, nb_groupes = 0;
    return 0;
}

int FISISV_SRT_CompleterZoneEntree(const char *bloc, int lg)
{
    (void)lg;
    if (!bloc)
        return DONNEE_INCONNUE;
    groupes = realloc(groupes, (nb_groupes + 1) * sizeof(Bloc));
    memset(&groupes[nb_groupes], 0, sizeof(Bloc));
    tampon_en_bloc(bloc, &groupes[nb_groupes++]);
    return 0;
}

int FISISV_SRT_AfficherZoneEntree(void) { return 0; }

/* ---- version et recherches --------------------------------------------------------------- */

/* Référentiel, base CCAM, date de modification, variante, commentaire, révision, logiciel. */
int FISISV_SRT_LireVersion(void)
{
    lire_referentiel();
    Bloc *v = nouveau_bloc(SRT_VERSION, 0);
    for (int i = 0; i < nb_ref; i++)
        if (ref[i].type == T_VERSION)
            for (int j = 0; j < ref[i].nb; j++)
                ajouter_champ(v, ref[i].champs[j], strlen(ref[i].champs[j]));
    while (v->nb < 7)
        ajouter_champ(v, "", 0);
    return 0;
}

/* Le nombre d'actes trouvés, puis leurs codes. */
static int rechercher(const char *texte, int par_mot_cle)
{
    char n[16];
    lire_referentiel();
    Bloc *r = reponse(SRT_RESULTAT_RECHERCHE, "0");
    for (int i = 0; i < nb_ref; i++) {
        const Bloc *a = &ref[i];
        if (a->type != T_ACTE)
            continue;
        if (par_mot_cle ? !strcasestr(champ(a, A_MOTS_CLES), texte) && !strcasestr(champ(a, A_LONG), texte)
                        : strncasecmp(champ(a, A_CODE), texte, strlen(texte)) != 0)
            continue;
        ajouter_champ(r, champ(a, A_CODE), strlen(champ(a, A_CODE)));
    }
    snprintf(n, sizeof n, "%d", r->nb - 1);
    free(r->champs[0]);
    r->champs[0] = strdup(n);
    return 0;
}

int FISISV_SRT_RechercherParMotCle(const char *mot_cle, int cadre)
{
    (void)cadre;
    return rechercher(mot_cle ? mot_cle : "", 1);
}

int FISISV_SRT_RechercherParFiltre(const char *filtre)
{
    return rechercher(filtre ? filtre : "", 0);
}

/* ---- modifications ------------------------------------------------------------------------ */

/* La clé de la zone : les champs de son premier groupe, séparés par des /. Une modification met
 * la valeur dans le groupe qui suit la clé, ou dans le seul groupe d'une donnée sans clé. */
static void cle_zone(char *cle, size_t lg, int pour_modifier)
{
    cle[0] = 0;
    for (int i = 0; nb_groupes > pour_modifier && i < groupes[0].nb; i++)
        snprintf(cle + strlen(cle), lg - strlen(cle), "%s%s", i ? "/" : "", groupes[0].champs[i]);
}

static int meme_modif(const Bloc *m, const char *id, const char *cle)
{
    return m->type == T_MODIFICATION && strcmp(champ(m, M_DONNEE), id) == 0 && strcmp(champ(m, M_CLE), cle) == 0;
}

/* La dernière modification de la donnée et de la clé en vigueur à la date, la non sauvegardée
 * d'abord. */
static Bloc *modification(const char *id, const char *cle, const char *date)
{
    Bloc *r = NULL;
    for (int i = 0; i < nb_modifs + nb_ref; i++) {
        Bloc *m = i < nb_modifs ? &modifs[i] : &ref[i - nb_modifs];
        if (meme_modif(m, id, cle) && strncmp(champ(m, M_DATE), date, 8) <= 0
            && (!r || strcmp(champ(m, M_DATE), champ(r, M_DATE)) > 0))
            r = m;
    }
    return r;
}

int FISISV_SRT_ModifierDonnee(const char *identifiant, const char *date)
{
    char cle[256];
    if (!identifiant || !date || nb_groupes == 0)
        return DONNEE_INCONNUE;
    cle_zone(cle, sizeof cle, 1);
    Bloc *valeur = &groupes[nb_groupes == 1 ? 0 : 1];
    modifs = realloc(modifs, (nb_modifs + 1) * sizeof(Bloc));
    Bloc *m = &modifs[nb_modifs++];
    memset(m, 0, sizeof *m);
    m->type = T_MODIFICATION;
    ajouter_champ(m, identifiant, strlen(identifiant));
    ajouter_champ(m, cle, strlen(cle));
    ajouter_champ(m, date, strlen(date));
    for (int i = 0; i < valeur->nb; i++)
        ajouter_champ(m, valeur->champs[i], strlen(valeur->champs[i]));
    return 0;
}

/* Défait les modifications de la donnée et de la clé, sauvegardées ou non. */
int FISISV_SRT_AnnulerModification(const char *identifiant)
{
    char cle[256], chemin[4096], ligne_fichier[8192];
    if (!identifiant)
        return DONNEE_INCONNUE;
    cle_zone(cle, sizeof cle, 0);
    for (int i = nb_modifs - 1; i >= 0; i--)
        if (meme_modif(&modifs[i], identifiant, cle)) {
            vider_bloc(&modifs[i]);
            modifs[i] = modifs[--nb_modifs];
        }
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), FICHIER);
    char *copie = malloc(strlen(chemin) + 2);
    sprintf(copie, "%s~", chemin);
    FILE *f = fopen(chemin, "r"), *g = f ? fopen(copie, "w") : NULL;
    size_t lg_id = strlen(identifiant), lg_cle = strlen(cle);
    while (g && fgets(ligne_fichier, sizeof ligne_fichier, f)) {
        /* « 9|donnée|clé|… » : la ligne d'une modification de cette donnée et de cette clé. */
        char *p = ligne_fichier + 2;
        if (!(atoi(ligne_fichier) == T_MODIFICATION && ligne_fichier[1] == '|' && strncmp(p, identifiant, lg_id) == 0
              && p[lg_id] == '|' && strncmp(p + lg_id + 1, cle, lg_cle) == 0 && p[lg_id + 1 + lg_cle] == '|'))
            fputs(ligne_fichier, g);
    }
    if (f)
        fclose(f);
    if (g)
        fclose(g), rename(copie, chemin);
    free(copie);
    return 0;
}

/* Écrit les modifications en attente à la fin du référentiel. */
int FISISV_SRT_SauvegarderReferentiel(const char *commentaire)
{
    char chemin[4096];
    (void)commentaire;
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), FICHIER);
    FILE *f = fopen(chemin, "a");
    if (!f)
        return DONNEE_INCONNUE;
    for (int i = 0; i < nb_modifs; i++) {
        fprintf(f, "%d", T_MODIFICATION);
        for (int j = 0; j < modifs[i].nb; j++)
            fprintf(f, "|%s", modifs[i].champs[j]);
        fputc('\n', f);
        vider_bloc(&modifs[i]);
    }
    nb_modifs = 0;
    fclose(f);
    return 0;
}

/* ---- consultations ------------------------------------------------------------------------ */

/* L'acte de la zone (3100, 3101 ou 3102) ; l'activité et la phase si le groupe les donne. */
static Bloc *acte_de_la_zone(const char **activite, const char **phase)
{
    Bloc *g = groupe_entree(3100, 0);
    if (!g)
        g = groupe_entree(3101, 0);
    if (!g)
        g = groupe_entree(3102, 0);
    if (activite)
        *activite = g && g->nb > 1 ? champ(g, 1) : NULL;
    if (phase)
        *phase = g && g->nb > 2 ? champ(g, 2) : NULL;
    return g ? acte(champ(g, 0)) : NULL;
}

/* Arborescence (CCAM-16a) : le nombre de niveaux, puis les niveaux du plus profond au premier. */
static void arborescence(const Bloc *a)
{
    char *s = strdup(champ(a, A_ARBORESCENCE)), *niveaux[32], *p, n[8];
    int nb = 0;
    for (p = strtok(s, "/"); p && nb < 32; p = strtok(NULL, "/"))
        niveaux[nb++] = p;
    snprintf(n, sizeof n, "%d", nb);
    Bloc *r = reponse(3119, n);
    while (nb-- > 0)
        ajouter_champ(r, niveaux[nb], strlen(niveaux[nb]));
    free(s);
}

static int consulter(const char *id, const char *date)
{
    const char *activite, *phase;
    char n[16];
    lire_referentiel();
    if (!id || !date)
        return DONNEE_INCONNUE;

    /* Les tables (TB) : mots-clés (21-1), codes de regroupement (13-1), modificateurs : la liste
     * (11-3), le forfait (11-1) et le taux (11-2) de celui de la zone (3121). */
    if (strncmp(id, "TB", 2) == 0) {
        Bloc *m = groupe_entree(3121, 0) ? modificateur(champ(groupe_entree(3121, 0), 0)) : NULL;
        if (strcmp(id, "TB11-1") == 0 || strcmp(id, "TB11-2") == 0) {
            if (!m)
                return PAS_DE_VALEUR;
            reponse(id[5] == '1' ? 3117 : 3114, champ(m, id[5] == '1' ? 2 : 3));
            return 0;
        }
        int table = strcmp(id, "TB21-1") == 0 ? T_ACTE : strcmp(id, "TB13-1") == 0 ? T_REGROUPEMENT
                  : strcmp(id, "TB11-3") == 0 ? T_MODIFICATEUR : 0;
        if (!table)
            return PAS_DE_VALEUR; /* une table que le référentiel de test ne remplit pas */
        Bloc *r = table == T_ACTE ? reponse(3119, "0") : NULL;
        for (int i = 0; i < nb_ref; i++) {
            if (ref[i].type != table)
                continue;
            if (r) { /* les mots-clés des actes, à la suite, leur nombre en tête */
                char *s = strdup(champ(&ref[i], A_MOTS_CLES));
                for (char *p = strtok(s, ","); p; p = strtok(NULL, ","))
                    ajouter_champ(r, p, strlen(p));
                free(s);
            } else { /* un groupe par code : code, libellé */
                Bloc *g = reponse(table == T_REGROUPEMENT ? SRT_REGROUPEMENT : 3118, champ(&ref[i], 0));
                ajouter_champ(g, champ(&ref[i], 1), strlen(champ(&ref[i], 1)));
            }
        }
        if (r) {
            snprintf(n, sizeof n, "%d", r->nb - 1);
            free(r->champs[0]);
            r->champs[0] = strdup(n);
        }
        return 0;
    }

    Bloc *a = acte_de_la_zone(&activite, &phase);
    if (strncmp(id, "CCAM-", 5) != 0)
        return DONNEE_INCONNUE;
    if (!a)
        return ACTE_INCONNU;
    int num = atoi(id + 5);
    if (num == 1) {
        reponse(3116, en_vigueur(a, date) ? "O" : "N");
        return 0;
    }
    if (!en_vigueur(a, date) && num != 18 && num != 19)
        return PAS_DE_VALEUR;
    Bloc *t = tarif(champ(a, A_CODE), activite, phase);
    switch (num) {
    case 2: /* les activités de l'acte : code, libellé */
        for (int i = 0; i < nb_ref; i++)
            if (ref[i].type == T_TARIF && strcmp(champ(&ref[i], T_ACTE_CODE), champ(a, A_CODE)) == 0) {
                int deja = 0;
                for (int j = 0; j < nb_blocs; j++)
                    deja |= strcmp(champ(&blocs[j], 0), champ(&ref[i], T_ACTIVITE)) == 0;
                if (!deja) {
                    Bloc *l = ligne(T_ACTIVITE_LIBELLE, champ(&ref[i], T_ACTIVITE));
                    ajouter_champ(reponse(3110, champ(&ref[i], T_ACTIVITE)), champ(l, 1), strlen(champ(l, 1)));
                }
            }
        return 0;
    case 4: { /* le nombre de phases de l'activité */
        int nb = 0;
        for (int i = 0; i < nb_ref; i++)
            nb += ref[i].type == T_TARIF && strcmp(champ(&ref[i], T_ACTE_CODE), champ(a, A_CODE)) == 0
                  && (!activite || strcmp(champ(&ref[i], T_ACTIVITE), activite) == 0);
        if (!nb)
            return ACTIVITE_INCONNUE;
        snprintf(n, sizeof n, "%d", nb);
        reponse(3111, n);
        return 0;
    }
    case 6: { /* les modificateurs permis pour l'activité : code, libellé, code, libellé… */
        if (!t)
            return ACTIVITE_INCONNUE;
        char *s = strdup(champ(t, T_MODIFICATEURS));
        Bloc *r = NULL;
        for (char *p = strtok(s, ","); p; p = strtok(NULL, ",")) {
            Bloc *m = modificateur(p);
            if (!m)
                continue;
            if (!r)
                r = nouveau_bloc(3118, 0);
            ajouter_champ(r, p, strlen(p));
            ajouter_champ(r, champ(m, 1), strlen(champ(m, 1)));
        }
        free(s);
        return r ? 0 : PAS_DE_VALEUR;
    }
    case 7: reponse(3112, champ(a, A_COURT)); return 0;
    case 8: reponse(3112, champ(a, A_LONG)); return 0;
    case 10: reponse(3112, champ(a, A_PRISE_EN_CHARGE)); return 0;
    case 11: reponse(3112, champ(a, A_NOTE)); return 0;
    case 16: arborescence(a); return 0;
    case 18: reponse(3113, champ(a, A_DEBUT)); return 0;
    case 19: reponse(3113, champ(a, A_FIN)); return 0;
    case 24: reponse(3116, *champ(a, A_ENTENTE) ? champ(a, A_ENTENTE) : "N"); return 0;
    case 37: /* le prix de l'acte, de l'activité et de la phase */
    case 42: /* le code de regroupement de l'activité (3118 : code, modificateur associé, sans) */
        if (!t)
            return ACTIVITE_INCONNUE;
        if (num == 37)
            reponse(3117, champ(t, T_PRIX));
        else
            ajouter_champ(reponse(3118, champ(t, T_REGROUPE)), "", 0);
        return 0;
    }
    /* Les autres données de l'acte (type, supplément de charge, remboursement exceptionnel,
     * dents, agrément…) : le référentiel de test n'en a pour aucun acte. */
    return PAS_DE_VALEUR;
}

/* La réponse du référentiel, que ses modifications en vigueur à la date changent : une donnée
 * d'une clé prend la valeur modifiée, suivie de la date d'effet (3130) ; une liste (TB13-1) gagne
 * les entrées ajoutées. */
int FISISV_SRT_ConsulterDonnee(const char *id, const char *date)
{
    char cle[256];
    int r = consulter(id, date);
    if (!id || !date || (r != 0 && r != PAS_DE_VALEUR))
        return r;
    cle_zone(cle, sizeof cle, 0);
    if (!*cle) {
        for (int i = 0; i < nb_modifs + nb_ref; i++) {
            Bloc *m = i < nb_modifs ? &modifs[i] : &ref[i - nb_modifs];
            if (meme_modif(m, id, "") && strncmp(champ(m, M_DATE), date, 8) <= 0) {
                Bloc *g = reponse(SRT_REGROUPEMENT, champ(m, M_VALEUR));
                for (int j = M_VALEUR + 1; j < m->nb; j++)
                    ajouter_champ(g, m->champs[j], strlen(m->champs[j]));
                r = 0;
            }
        }
        return r;
    }
    Bloc *m = modification(id, cle, date);
    if (!m)
        return r;
    if (r != 0)
        nouveau_bloc(3112, 0);
    Bloc *v = &blocs[0];
    for (int j = M_VALEUR; j < m->nb; j++) {
        if (j - M_VALEUR < v->nb)
            free(v->champs[j - M_VALEUR]), v->champs[j - M_VALEUR] = strdup(m->champs[j]);
        else
            ajouter_champ(v, m->champs[j], strlen(m->champs[j]));
    }
    reponse(3130, champ(m, M_DATE));
    return 0;
}

/* ---- règles et contrôles ------------------------------------------------------------------ */

/* C-Pu : le prix unitaire de chaque ligne (3410 : ligne, date, acte, activité, phase), celui du
 * tarif ou de sa modification (CCAM-37) en vigueur à la date de la ligne. */
static int regle_prix_unitaire(void)
{
    Bloc *l;
    char cle[64];
    for (int i = 0; (l = groupe_entree(3410, i)) != NULL; i++) {
        Bloc *a = acte(champ(l, 2)), *t = tarif(champ(l, 2), champ(l, 3), champ(l, 4));
        if (!a)
            return ACTE_INCONNU;
        if (!t)
            return ACTIVITE_INCONNUE;
        if (!en_vigueur(a, champ(l, 1)))
            return PAS_DE_VALEUR;
        snprintf(cle, sizeof cle, "%s/%s/%s", champ(l, 2), champ(l, 3), champ(l, 4));
        Bloc *m = modification("CCAM-37", cle, champ(l, 1)), *r = reponse(3411, champ(l, 0));
        const char *prix = m ? champ(m, M_VALEUR) : champ(t, T_PRIX);
        ajouter_champ(r, prix, strlen(prix));
    }
    return 0;
}

/* Le groupe de la zone de ce type pour la ligne (champ 0) donnée. */
static Bloc *groupe_ligne(int type, const char *ligne_acte)
{
    Bloc *g;
    for (int i = 0; (g = groupe_entree(type, i)) != NULL; i++)
        if (strcmp(champ(g, 0), ligne_acte) == 0)
            return g;
    return NULL;
}

/* C-Base : la base de remboursement de chaque ligne (3420 : ligne, date, lieu, terminologie, acte,
 * activité, phase, 4 modificateurs, code d'association…) depuis son prix unitaire (3411) : chaque
 * modificateur la multiplie par son taux et y ajoute son forfait, puis le code d'association lui
 * applique son taux. Réponse 3421 : ligne, base, base hors forfaits, base du tiers payant AMO. */
static int regle_base(void)
{
    Bloc *l;
    char b[3][24];
    for (int i = 0; (l = groupe_entree(3420, i)) != NULL; i++) {
        Bloc *pu = groupe_ligne(3411, champ(l, 0)), *as = NULL;
        if (!pu || !acte(champ(l, 4)))
            return ACTE_INCONNU;
        double base = atof(champ(pu, 1)), forfaits = 0;
        for (int m = 7; m <= 10; m++) {
            Bloc *mod = *champ(l, m) ? modificateur(champ(l, m)) : NULL;
            if (*champ(l, m) && !mod)
                return CONTROLE_REFUSE;
            if (mod)
                base = base * atof(champ(mod, 3)) / 1000, forfaits += atof(champ(mod, 2));
        }
        if (*champ(l, 11) && !(as = ligne(T_ASSOCIATION, champ(l, 11))))
            return CONTROLE_REFUSE;
        double taux = as ? atof(champ(as, 1)) / 1000 : 1;
        snprintf(b[0], sizeof b[0], "%.0f", (base + forfaits) * taux);
        snprintf(b[1], sizeof b[1], "%.0f", base * taux);
        Bloc *r = reponse(3421, champ(l, 0));
        ajouter_champ(r, b[0], strlen(b[0]));
        ajouter_champ(r, b[1], strlen(b[1]));
        ajouter_champ(r, b[0], strlen(b[0]));
    }
    return 0;
}

/* C-Association : chaque ligne (3310 : ligne, date, acte, activité…) seule sur la facture a son
 * association prévue (P) ; à plusieurs, aucune ne l'est (N) et chacune attend son code. */
static int regle_association(void)
{
    Bloc *l;
    int nb = 0;
    while (groupe_entree(3310, nb))
        nb++;
    for (int i = 0; (l = groupe_entree(3310, i)) != NULL; i++) {
        Bloc *r = reponse(3311, champ(l, 0));
        ajouter_champ(r, "", 0);
        ajouter_champ(r, nb > 1 ? "N" : "P", 1);
    }
    return 0;
}

/* C-Compatibilite : deux actes de la facture (3310) que le référentiel déclare incompatibles
 * donnent, sur la ligne du second, un résultat de gravité 4 et son message (3311 : ligne, règle,
 * gravité, message), sauf si cette ligne a été forcée (3530). */
static int regle_compatibilite(void)
{
    Bloc *l, *m;
    char msg[128];
    for (int i = 0; (l = groupe_entree(3310, i)) != NULL; i++)
        for (int j = 0; j < i && (m = groupe_entree(3310, j)) != NULL; j++)
            for (int k = 0; k < nb_ref; k++) {
                const Bloc *c = &ref[k];
                if (c->type != T_INCOMPATIBLE || groupe_ligne(3530, champ(l, 0))
                    || !((strcmp(champ(c, 0), champ(m, 2)) == 0 && strcmp(champ(c, 1), champ(l, 2)) == 0)
                         || (strcmp(champ(c, 1), champ(m, 2)) == 0 && strcmp(champ(c, 0), champ(l, 2)) == 0)))
                    continue;
                snprintf(msg, sizeof msg, "L'acte %s n'est pas compatible avec l'acte %s", champ(l, 2), champ(m, 2));
                Bloc *r = reponse(3311, champ(l, 0));
                ajouter_champ(r, "RC17", 4);
                ajouter_champ(r, "4", 1);
                ajouter_champ(r, msg, strlen(msg));
            }
    return 0;
}

/* C-Executant : la spécialité (3220 : spécialité, acte, activité) peut-elle faire l'acte ? */
static int controle_executant(const char *date)
{
    Bloc *g = groupe_entree(3220, 0);
    Bloc *a = g ? acte(champ(g, 1)) : NULL;
    if (!a)
        return ACTE_INCONNU;
    if (!en_vigueur(a, date))
        return PAS_DE_VALEUR;
    const char *s = champ(a, A_SPECIALITES);
    return !*s || strstr(s, champ(g, 0)) ? 0 : CONTROLE_REFUSE;
}

/* Les contrôles que le référentiel de test ne restreint pas (âge, assurance, dents, agrément
 * de radiologie…) sont respectés. */
int FISISV_SRT_ControlerDonnees(const char *id, const char *date)
{
    lire_referentiel();
    if (id && strcmp(id, "C-Executant") == 0)
        return controle_executant(date ? date : "");
    return 0;
}

/* De même, les règles sans donnée dans le référentiel de test (exonérations, forfaits) ne
 * demandent rien. */
int FISISV_SRT_AppliquerRegle(const char *id)
{
    lire_referentiel();
    if (!id)
        return DONNEE_INCONNUE;
    if (strcmp(id, "C-Pu") == 0)
        return regle_prix_unitaire();
    if (strcmp(id, "C-Base") == 0)
        return regle_base();
    if (strcmp(id, "C-Association") == 0)
        return regle_association();
    if (strcmp(id, "C-Compatibilite") == 0)
        return regle_compatibilite();
    return 0;
}

int FISISV_SRT_ControleComplet(void)
{
    lire_referentiel();
    int r = regle_compatibilite();
    return r ? r : regle_prix_unitaire();
}
