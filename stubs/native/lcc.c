/* Stand-in de lcc.dll (compteur de la carte Vitale du lecteur) : la carte est présente et sous
 * tension quand son fichier vitale.txt est là ; son compteur change chaque fois que ce fichier
 * change, comme celui d'une carte retirée puis réintroduite. */
#include "commun.h"

#include <stdio.h>
#include <sys/stat.h>

/* La ressource du lecteur, que 001 passe ByVal, ne sert pas ici. */
int LireCompteurCarte(void *ressource_lecteur, short coupleur, int *compteur, int *presence,
                      int *tension)
{
    char chemin[4096];
    struct stat st;
    (void)ressource_lecteur, (void)coupleur;
    snprintf(chemin, sizeof chemin, "%s/vitale.txt", dossier_cartes());
    *presence = *tension = stat(chemin, &st) == 0;
    *compteur = *presence ? (int)st.st_mtime : 0;
    return 0;
}
