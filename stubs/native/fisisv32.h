/* Stand-ins natifs de TransCAM : la lecture des cartes de fisisv32.c, que le stand-in de SSVW32.dll
 * (ssvw32.c) partage. */
#ifndef FISISV32_H
#define FISISV32_H

#include <stddef.h>

typedef struct {
    int type;
    int nb;
    char **champs;
} Bloc;

/* Blocs de la dernière lecture. */
extern Bloc *blocs;
extern int nb_blocs;
/* Lit un fichier de cartes du dossier des cartes dans blocs ; rend 0 s'il n'existe pas. */
int lire_fichier(const char *nom, char *code, size_t lg_code);
/* 0 si la CPS est dans le lecteur et son code porteur vérifié (celui donné ou un précédent), sinon le
 * code d'erreur. */
int verifier_cps(const char *code_porteur);
/* Les blocs et leur forme « 000101<#F>champ<#F> » (fisisv32.c), que fisisv32_lots.c partage. */
void vider_bloc(Bloc *b);
void ajouter_champ(Bloc *b, const char *texte, size_t lg);
void vider_blocs(void);
char *bloc_en_tampon(const Bloc *b);
void tampon_en_bloc(const char *t, Bloc *b);
Bloc *nouveau_bloc(int type, int nb);

#endif
