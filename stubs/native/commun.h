/* Stand-ins natifs de TransCAM : fonctions communes aux bibliothèques de stubs/native (chemins
 * Windows ramenés dans la copie de travail, chaînes rendues au code VB). */
#ifndef COMMUN_H
#define COMMUN_H

/* Dossier qui tient lieu du dossier Windows et des chemins c:\... que le code nomme :
 * $TRANSCAM_WINDOWS, sinon 004_TransCAM/src/setup de la copie de travail. */
const char *dossier_windows(void);
/* Dossier des fichiers de cartes du lecteur : $TRANSCAM_CARTES, sinon stubs/native/cartes. */
const char *dossier_cartes(void);
/* Chemin Unix (à libérer) d'un chemin que le code donne à la façon de Windows. */
char *chemin_unix(const char *chemin);
/* Copie src dans le tampon d'une chaîne VB (ANSI, marshalée en UTF-8) de taille caractères, comme
 * Windows. Rend le nombre de caractères copiés, ce que le code VB garde avec Left(tampon, n). */
int copier_chaine(char *tampon, int taille, const char *src);

#endif
