/* Stand-in de fisuti32.dll, la bibliothèque d'outils : la date de Pâques est calculée pour de
 * bon ; la liste des fenêtres du bureau Windows est vide, il n'y en a pas ici. */
#include "commun.h"

#include <stdio.h>
#include <stdlib.h>
#include <string.h>

int fisuti32_VersionNumber(void) { return 100; }

/* pDateSur10 arrive en « jj/mm/aaaa » (seule l'année compte) et repart avec le dimanche de
 * Pâques de cette année, dans la même forme (calendrier grégorien, méthode de Meeus). */
int fisuti32_DateDePaques(char *date_sur_10)
{
    char d[16];
    if (!date_sur_10 || strlen(date_sur_10) < 10)
        return -1;
    int an = atoi(date_sur_10 + 6);
    int a = an % 19, b = an / 100, c = an % 100, e = b % 4, f = (b + 8) / 25, g = (b - f + 1) / 3;
    int h = (19 * a + b - b / 4 - g + 15) % 30, i = c / 4, k = c % 4;
    int l = (32 + 2 * e + 2 * i - h - k) % 7, m = (a + 11 * h + 22 * l) / 451;
    int mois = (h + l - 7 * m + 114) / 31, jour = (h + l - 7 * m + 114) % 31 + 1;
    snprintf(d, sizeof d, "%02d/%02d/%04d", jour, mois, an);
    memcpy(date_sur_10, d, 10);
    return 0;
}

/* Rend la longueur de la liste « <#F>classe<#F>titre<#F>… » : 0, aucune fenêtre. */
int fisuti32_ListeFenetres(char *tampon, int lg, int avec_titre_seulement, int applications_seulement)
{
    (void)avec_titre_seulement, (void)applications_seulement;
    return copier_chaine(tampon, lg, "");
}
