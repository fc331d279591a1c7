/* Stand-ins natifs de TransCAM : la lecture des cartes et les blocs de fisisv32.c, que le stand-in
 * de SSVW32.dll (ssvw32.c) et les autres fichiers de FISISV32 (fisisv32_srt.c…) partagent. */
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
/* 0 si la CPS est dans le lecteur et que le code porteur donné est le sien, sinon le code d'erreur. */
int verifier_cps(const char *code_porteur);
/* Blocs et champs : vide un bloc ; ajoute un champ de lg octets ; lit un tampon
 * « 000101<#F>a<#F> » dans b ; ajoute aux blocs rendus un bloc de nb champs vides ; vide les blocs
 * rendus. */
void vider_bloc(Bloc *b);
void ajouter_champ(Bloc *b, const char *texte, size_t lg);
void tampon_en_bloc(const char *t, Bloc *b);
Bloc *nouveau_bloc(int type, int nb);
void vider_blocs(void);

#endif
