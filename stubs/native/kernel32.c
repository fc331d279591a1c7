/* Stand-in de kernel32.dll pour TransCAM sous Mono : les fonctions que le code déclare et
 * appelle. Les fichiers ini sont lus et écrits pour de bon, comme le fait Windows (sections et
 * clés sans casse, fichier sans dossier cherché dans le dossier Windows) ; le dossier Windows et
 * les chemins c:\... que le code nomme sont ramenés dans un dossier de la copie de travail
 * (voir commun.c). Les chaînes passent en UTF-8, les longueurs rendues comptent des caractères. */
#include "commun.h"

#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <libgen.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <time.h>
#include <unistd.h>

/* ---- fichiers ini ---------------------------------------------------------------------- */

typedef struct {
    char **l;
    int n;
    const char *fin; /* fin de ligne du fichier, "\r\n" pour un fichier neuf */
} Ini;

static void lire_ini(const char *chemin, Ini *f)
{
    /* Un nom vide ou un dossier ne se lit pas : les valeurs par défaut valent, comme sous Windows. */
    struct stat st;
    FILE *fp = stat(chemin, &st) == 0 && S_ISREG(st.st_mode) ? fopen(chemin, "rb") : NULL;
    char *tout = NULL, *p, *q;
    long t = 0;
    f->l = NULL;
    f->n = 0;
    f->fin = "\r\n";
    if (!fp)
        return;
    fseek(fp, 0, SEEK_END);
    t = ftell(fp);
    fseek(fp, 0, SEEK_SET);
    tout = malloc(t + 1);
    t = (long)fread(tout, 1, t, fp);
    tout[t] = 0;
    fclose(fp);
    if (!strstr(tout, "\r\n") && strchr(tout, '\n'))
        f->fin = "\n";
    p = strncmp(tout, "\xEF\xBB\xBF", 3) == 0 ? tout + 3 : tout;
    for (; *p; p = q) {
        q = strchr(p, '\n');
        size_t lg = q ? (size_t)(q - p) : strlen(p);
        q = q ? q + 1 : p + lg;
        if (lg && p[lg - 1] == '\r')
            lg--;
        f->l = realloc(f->l, (f->n + 1) * sizeof(char *));
        f->l[f->n] = strndup(p, lg);
        f->n++;
    }
    free(tout);
}

static int ecrire_ini(const char *chemin, Ini *f)
{
    FILE *fp = fopen(chemin, "wb");
    if (!fp)
        return 0;
    for (int i = 0; i < f->n; i++)
        fprintf(fp, "%s%s", f->l[i], f->fin);
    return fclose(fp) == 0;
}

static void liberer_ini(Ini *f)
{
    for (int i = 0; i < f->n; i++)
        free(f->l[i]);
    free(f->l);
}

static void oter_ligne(Ini *f, int i)
{
    free(f->l[i]);
    memmove(f->l + i, f->l + i + 1, (f->n - i - 1) * sizeof(char *));
    f->n--;
}

static void inserer_ligne(Ini *f, int i, char *ligne)
{
    f->l = realloc(f->l, (f->n + 1) * sizeof(char *));
    memmove(f->l + i + 1, f->l + i, (f->n - i) * sizeof(char *));
    f->l[i] = ligne;
    f->n++;
}

/* Début et longueur, sans les blancs qui l'entourent, du texte entre a et b. */
static const char *sans_blancs(const char *a, const char *b, int *lg)
{
    while (a < b && (*a == ' ' || *a == '\t'))
        a++;
    while (b > a && (b[-1] == ' ' || b[-1] == '\t'))
        b--;
    *lg = (int)(b - a);
    return a;
}

static int egal(const char *a, int lg, const char *nom)
{
    return (int)strlen(nom) == lg && strncasecmp(a, nom, lg) == 0;
}

/* Nom de la section que la ligne ouvre, ou NULL. */
static const char *section(const char *ligne, int *lg)
{
    const char *d = sans_blancs(ligne, ligne + strlen(ligne), lg), *f;
    if (*lg == 0 || *d != '[' || !(f = memchr(d, ']', *lg)))
        return NULL;
    return sans_blancs(d + 1, f, lg);
}

/* Clé de la ligne « clé=valeur », ou NULL ; *val reçoit le début de la valeur. */
static const char *cle(const char *ligne, int *lg, const char **val)
{
    const char *egale = strchr(ligne, '=');
    if (!egale || *ligne == ';' || *ligne == '[')
        return NULL;
    *val = egale + 1;
    return sans_blancs(ligne, egale, lg);
}

/* Lignes [debut, fin[ de la section nommée ; rend 0 si elle n'y est pas. */
static int trouver_section(Ini *f, const char *nom, int *debut, int *fin)
{
    int lg;
    const char *s;
    for (int i = 0; i < f->n; i++)
        if ((s = section(f->l[i], &lg)) && egal(s, lg, nom)) {
            *debut = i;
            for (*fin = i + 1; *fin < f->n && !section(f->l[*fin], &lg); (*fin)++)
                ;
            return 1;
        }
    return 0;
}

static int trouver_cle(Ini *f, int debut, int fin, const char *nom, const char **val)
{
    int lg;
    const char *c;
    for (int i = debut + 1; i < fin; i++)
        if ((c = cle(f->l[i], &lg, val)) && egal(c, lg, nom))
            return i;
    return -1;
}

/* Les noms NUL-terminés mis bout à bout (liste des sections ou des clés), comme Windows les
 * rend quand la section ou la clé demandée est NULL. */
static int copier_liste(char *tampon, int taille, char **noms, int n)
{
    int pos = 0;
    if (taille < 2)
        return 0;
    for (int i = 0; i < n; i++) {
        int lg = (int)strlen(noms[i]);
        if (pos + lg + 1 > taille - 1)
            lg = taille - 2 - pos;
        if (lg < 0)
            break;
        memcpy(tampon + pos, noms[i], lg);
        pos += lg;
        tampon[pos++] = 0;
    }
    tampon[pos] = 0;
    return pos ? pos : 0;
}

static int profil_chaine(const char *app, const char *nom, const char *defaut, char *tampon,
                         int taille, const char *fichier)
{
    char *chemin = chemin_unix(fichier ? fichier : "win.ini"), *valeur = NULL, **noms = NULL;
    Ini f;
    int debut, fin, i, lg, n = 0, r;
    const char *v, *s;
    lire_ini(chemin, &f);
    free(chemin);
    if (!app || !nom) {
        for (i = 0; i < f.n; i++) {
            if (!app && (s = section(f.l[i], &lg)))
                noms = realloc(noms, (n + 1) * sizeof(char *)), noms[n++] = strndup(s, lg);
        }
        if (app && trouver_section(&f, app, &debut, &fin))
            for (i = debut + 1; i < fin; i++)
                if ((s = cle(f.l[i], &lg, &v)))
                    noms = realloc(noms, (n + 1) * sizeof(char *)), noms[n++] = strndup(s, lg);
        r = copier_liste(tampon, taille, noms, n);
        while (n)
            free(noms[--n]);
        free(noms);
        liberer_ini(&f);
        return r;
    }
    if (trouver_section(&f, app, &debut, &fin) && trouver_cle(&f, debut, fin, nom, &v) >= 0) {
        s = sans_blancs(v, v + strlen(v), &lg);
        if (lg >= 2 && (s[0] == '"' || s[0] == '\'') && s[lg - 1] == s[0])
            s++, lg -= 2;
        valeur = strndup(s, lg);
    } else {
        /* Windows ôte les blancs de fin de la valeur par défaut. */
        valeur = strdup(defaut ? defaut : "");
        for (lg = (int)strlen(valeur); lg && valeur[lg - 1] == ' '; lg--)
            valeur[lg - 1] = 0;
    }
    r = copier_chaine(tampon, taille, valeur);
    free(valeur);
    liberer_ini(&f);
    return r;
}

int GetPrivateProfileStringA(const char *app, const char *nom, const char *defaut, char *tampon,
                             int taille, const char *fichier)
{
    return profil_chaine(app, nom, defaut, tampon, taille, fichier);
}

int GetPrivateProfileIntA(const char *app, const char *nom, int defaut, const char *fichier)
{
    char *chemin = chemin_unix(fichier ? fichier : "win.ini");
    Ini f;
    int debut, fin, r = defaut;
    const char *v;
    lire_ini(chemin, &f);
    free(chemin);
    if (app && nom && trouver_section(&f, app, &debut, &fin) && trouver_cle(&f, debut, fin, nom, &v) >= 0)
        r = (int)strtol(v, NULL, 10);
    liberer_ini(&f);
    return r;
}

int WritePrivateProfileStringA(const char *app, const char *nom, const char *valeur,
                               const char *fichier)
{
    char *chemin, *ligne;
    Ini f;
    int debut, fin, i, r = 1, change = 1;
    const char *v;
    if (!app)
        return 0;
    chemin = chemin_unix(fichier ? fichier : "win.ini");
    lire_ini(chemin, &f);
    if (!trouver_section(&f, app, &debut, &fin)) {
        change = nom && valeur;
        if (nom && valeur) {
            ligne = malloc(strlen(app) + 3);
            sprintf(ligne, "[%s]", app);
            inserer_ligne(&f, f.n, ligne);
            debut = f.n - 1;
            fin = f.n;
        }
    } else if (!nom) {
        /* Clé NULL : toute la section s'en va. */
        for (i = fin - 1; i >= debut; i--)
            oter_ligne(&f, i);
    } else if ((i = trouver_cle(&f, debut, fin, nom, &v)) >= 0 && !valeur)
        oter_ligne(&f, i);
    else if (i < 0 && !valeur)
        change = 0;
    if (nom && valeur && trouver_section(&f, app, &debut, &fin)) {
        ligne = malloc(strlen(nom) + strlen(valeur) + 2);
        sprintf(ligne, "%s=%s", nom, valeur);
        if ((i = trouver_cle(&f, debut, fin, nom, &v)) >= 0) {
            free(f.l[i]);
            f.l[i] = ligne;
        } else {
            /* Après la dernière ligne non vide de la section. */
            for (i = fin; i > debut + 1 && f.l[i - 1][0] == 0; i--)
                ;
            inserer_ligne(&f, i, ligne);
        }
    }
    if (change)
        r = ecrire_ini(chemin, &f);
    liberer_ini(&f);
    free(chemin);
    return r;
}

/* ---- version large, pour les déclarations C# en CharSet.Unicode ----------------------- */

static char *utf8(const uint16_t *w)
{
    size_t n = 0, i = 0;
    char *r;
    if (!w)
        return NULL;
    while (w[n])
        n++;
    r = malloc(n * 3 + 1);
    for (size_t k = 0; k < n; k++) {
        uint32_t c = w[k];
        if (c >= 0xD800 && c < 0xDC00 && k + 1 < n)
            c = 0x10000 + ((c - 0xD800) << 10) + (w[++k] - 0xDC00);
        if (c < 0x80)
            r[i++] = (char)c;
        else if (c < 0x800)
            r[i++] = (char)(0xC0 | c >> 6), r[i++] = (char)(0x80 | (c & 0x3F));
        else if (c < 0x10000)
            r[i++] = (char)(0xE0 | c >> 12), r[i++] = (char)(0x80 | ((c >> 6) & 0x3F)),
            r[i++] = (char)(0x80 | (c & 0x3F));
        else
            r[i++] = (char)(0xF0 | c >> 18), r[i++] = (char)(0x80 | ((c >> 12) & 0x3F)),
            r[i++] = (char)(0x80 | ((c >> 6) & 0x3F)), r[i++] = (char)(0x80 | (c & 0x3F));
    }
    r[i] = 0;
    return r;
}

/* Le tampon est la chaîne .NET elle-même, de taille caractères : la valeur y est écrite en place.
 * Rend le nombre de caractères UTF-16 écrits. */
static int copier_large(uint16_t *tampon, int taille, const char *s)
{
    int place = taille - 1, n = 0;
    const unsigned char *p = (const unsigned char *)s;
    if (!tampon || taille <= 0)
        return 0;
    while (*p && n < place) {
        uint32_t c = *p++;
        if (c >= 0xF0)
            c = (c & 7) << 18 | (p[0] & 0x3F) << 12 | (p[1] & 0x3F) << 6 | (p[2] & 0x3F), p += 3;
        else if (c >= 0xE0)
            c = (c & 15) << 12 | (p[0] & 0x3F) << 6 | (p[1] & 0x3F), p += 2;
        else if (c >= 0xC0)
            c = (c & 31) << 6 | (p[0] & 0x3F), p += 1;
        if (c >= 0x10000) {
            if (n + 2 > place)
                break;
            c -= 0x10000;
            tampon[n++] = (uint16_t)(0xD800 + (c >> 10));
            c = 0xDC00 + (c & 0x3FF);
        }
        tampon[n++] = (uint16_t)c;
    }
    tampon[n] = 0;
    return n;
}

int GetPrivateProfileStringW(const uint16_t *app, const uint16_t *nom, const uint16_t *defaut,
                             uint16_t *tampon, int taille, const uint16_t *fichier)
{
    char *a = utf8(app), *n = utf8(nom), *d = utf8(defaut), *f = utf8(fichier);
    char *val = calloc(taille > 0 ? taille * 4 + 1 : 1, 1);
    int r;
    profil_chaine(a, n, d, val, taille * 4 + 1, f);
    r = copier_large(tampon, taille, val);
    free(a), free(n), free(d), free(f), free(val);
    return r;
}

/* ---- dossiers, environnement, horloge, fichiers ---------------------------------------- */

int GetWindowsDirectoryA(char *tampon, int taille)
{
    return copier_chaine(tampon, taille, dossier_windows());
}

int GetTempPathA(int taille, char *tampon)
{
    const char *t = getenv("TMPDIR");
    char d[4096];
    snprintf(d, sizeof d, "%s/", t && *t ? t : "/tmp");
    return copier_chaine(tampon, taille, d);
}

int GetEnvironmentVariableA(const char *nom, char *tampon, int taille)
{
    const char *v = nom ? getenv(nom) : NULL;
    return v ? copier_chaine(tampon, taille, v) : 0;
}

uint32_t GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (uint32_t)(t.tv_sec * 1000 + t.tv_nsec / 1000000);
}

/* FILE_ATTRIBUTE_READONLY (1) retire le droit d'écriture, tout autre attribut le rend. */
int SetFileAttributesA(const char *fichier, uint32_t attributs)
{
    char *chemin;
    struct stat st;
    int r = 0;
    if (!fichier)
        return 0;
    chemin = chemin_unix(fichier);
    if (stat(chemin, &st) == 0)
        r = chmod(chemin, attributs & 1 ? st.st_mode & ~0222 : st.st_mode | 0200) == 0;
    free(chemin);
    return r;
}

int GetDiskFreeSpaceA(const char *racine, int *secteurs_par_cluster, int *octets_par_secteur,
                      int *clusters_libres, int *clusters_total)
{
    char *chemin = chemin_unix(racine ? racine : "c:\\"), *p = chemin;
    struct statvfs s;
    int r;
    /* Une racine qui ne nomme pas de dossier d'ici (« 0:\ », la lettre qu'un chemin relatif
     * donne) : le dossier le plus proche au-dessus, le dossier courant pour un chemin relatif. */
    while (!(r = statvfs(p, &s) == 0) && strcmp(p, "/") && strcmp(p, "."))
        p = dirname(p);
    free(chemin);
    if (!r)
        return 0;
    *secteurs_par_cluster = 8;
    *octets_par_secteur = 512;
    unsigned long long libres = (unsigned long long)s.f_bavail * s.f_frsize / 4096;
    unsigned long long total = (unsigned long long)s.f_blocks * s.f_frsize / 4096;
    *clusters_libres = libres > 0x7FFFFFFF ? 0x7FFFFFFF : (int)libres;
    *clusters_total = total > 0x7FFFFFFF ? 0x7FFFFFFF : (int)total;
    return 1;
}

/* ---- bibliothèques chargées par le code ------------------------------------------------ */

/* Une DLL nommée par son chemin Windows se charge là où il mène ; sinon, comme sous Windows, à
 * côté du programme, c'est-à-dire à côté de ce stand-in, où native.targets copie les autres : sous
 * son nom exact, puis en lib<nom>.so. */
void *LoadLibraryA(const char *nom)
{
    char *chemin = chemin_unix(nom), ici[4096], essai[8192];
    void *h = access(chemin, F_OK) == 0 ? dlopen(chemin, RTLD_NOW) : NULL;
    Dl_info info;
    if (!h && dladdr((void *)LoadLibraryA, &info)) {
        char *base = strrchr(chemin, '/') ? strrchr(chemin, '/') + 1 : chemin, *point;
        snprintf(ici, sizeof ici, "%s", info.dli_fname);
        snprintf(essai, sizeof essai, "%s/%s", dirname(ici), base);
        h = dlopen(essai, RTLD_NOW);
        if (!h) {
            snprintf(essai, sizeof essai, "%s/lib%s", ici, base);
            if ((point = strrchr(essai, '.')) && strcasecmp(point, ".dll") == 0)
                *point = 0;
            for (char *p = essai + strlen(ici) + 4; *p; p++)
                *p = tolower((unsigned char)*p);
            strcat(essai, ".so");
            h = dlopen(essai, RTLD_NOW);
        }
    }
    free(chemin);
    return h;
}

void *GetProcAddress(void *module, const char *nom) { return module ? dlsym(module, nom) : NULL; }

int FreeLibrary(void *module) { return module && dlclose(module) == 0; }
