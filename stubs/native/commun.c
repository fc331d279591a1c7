/* Stand-ins natifs de TransCAM : fonctions communes (voir commun.h). */
#include "commun.h"

#include <ctype.h>
#include <dirent.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

#ifndef RACINE
#define RACINE "."
#endif

const char *dossier_windows(void)
{
    const char *d = getenv("TRANSCAM_WINDOWS");
    return d && *d ? d : RACINE "/004_TransCAM/src/setup";
}

const char *dossier_cartes(void)
{
    const char *d = getenv("TRANSCAM_CARTES");
    return d && *d ? d : RACINE "/stubs/native/cartes";
}

static char *joindre(const char *a, const char *b)
{
    char *r = malloc(strlen(a) + strlen(b) + 2);
    strcpy(r, a);
    if (*a && a[strlen(a) - 1] != '/')
        strcat(r, "/");
    strcat(r, b);
    return r;
}

/* Windows ignore la casse des noms : chaque élément absent est cherché sans tenir compte de la
 * casse dans le dossier qui le contient. */
static char *casse_windows(const char *chemin)
{
    char *r = malloc(strlen(chemin) + 1), *copie = strdup(chemin), *elt, *reste = copie;
    struct stat st;
    r[0] = 0;
    if (*chemin == '/')
        strcpy(r, "/");
    while ((elt = strsep(&reste, "/")) != NULL) {
        if (!*elt)
            continue;
        size_t base = strlen(r);
        if (base && r[base - 1] != '/')
            strcat(r, "/"), base++;
        strcat(r, elt);
        if (stat(r, &st) == 0)
            continue;
        r[base] = 0;
        DIR *d = opendir(base ? r : ".");
        struct dirent *e;
        const char *trouve = elt;
        while (d && (e = readdir(d)) != NULL)
            if (strcasecmp(e->d_name, elt) == 0) {
                trouve = e->d_name;
                break;
            }
        strcat(r, trouve);
        if (d)
            closedir(d);
    }
    free(copie);
    return r;
}

char *chemin_unix(const char *chemin)
{
    char *s = strdup(chemin), *p, *r;
    for (p = s; *p; p++)
        if (*p == '\\')
            *p = '/';
    if (isalpha((unsigned char)s[0]) && s[1] == ':') {
        /* c:\windows\fisisv32.ini, c:\transcam\tcsoin.ini… : le fichier du même nom dans le
         * dossier Windows. */
        p = strrchr(s, '/');
        r = joindre(dossier_windows(), p ? p + 1 : s + 2);
    } else if (s[0] == '/' || strchr(s, '/'))
        /* Un chemin qui nomme un dossier se lit depuis le dossier courant, comme sous Windows. */
        r = strdup(s);
    else
        /* Un nom de fichier seul se lit dans le dossier Windows, comme sous Windows. */
        r = joindre(dossier_windows(), s);
    free(s);
    p = casse_windows(r);
    free(r);
    return p;
}

int copier_chaine(char *tampon, int taille, const char *src)
{
    /* Comme sous Windows, le tampon tient taille caractères : la valeur y prend au plus taille - 1
     * octets, suivis d'un NUL. */
    int n = 0, car = 0;
    if (!tampon || taille <= 0)
        return 0;
    while (src[n]) {
        int l = 1;
        while ((src[n + l] & 0xC0) == 0x80)
            l++;
        if (n + l > taille - 1)
            break;
        n += l;
        car++;
    }
    memcpy(tampon, src, n);
    tampon[n] = 0;
    return car;
}
