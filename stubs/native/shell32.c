/* Stand-in de shell32.dll : un document ou une adresse s'ouvrent par xdg-open, l'association de
 * fichiers du bureau Linux, un programme est lancé ; les dossiers spéciaux sont ceux que Mono
 * donne à Environment.GetFolderPath. */
#include "commun.h"

#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

#define SE_ERR_FNF 2
#define SE_ERR_NOASSOC 31
#define SE_SUCCES 42

/* Chemin de xdg-open dans le PATH, ou 0. */
static int xdg_open(char *chemin, size_t lg)
{
    const char *path = getenv("PATH");
    char *copie = strdup(path ? path : "/usr/bin:/bin"), *d, *reste = copie;
    int ok = 0;
    while (!ok && (d = strsep(&reste, ":")))
        ok = snprintf(chemin, lg, "%s/xdg-open", *d ? d : ".") < (int)lg && access(chemin, X_OK) == 0;
    free(copie);
    return ok;
}

static int est_adresse(const char *s)
{
    return strstr(s, "://") || strncasecmp(s, "www.", 4) == 0 || strncasecmp(s, "mailto:", 7) == 0;
}

int ShellExecuteA(int fenetre, const char *operation, const char *fichier, const char *parametres,
                  const char *dossier, int affichage)
{
    char programme[4096], *cible, *dir;
    struct stat st;
    int executable = 0;
    pid_t p;
    (void)fenetre, (void)affichage;
    if (!fichier || (operation && *operation && strcasecmp(operation, "open") != 0))
        return SE_ERR_NOASSOC;
    if (est_adresse(fichier)) {
        cible = malloc(strlen(fichier) + 8);
        sprintf(cible, "%s%s", strncasecmp(fichier, "www.", 4) == 0 ? "http://" : "", fichier);
    }
    else {
        cible = chemin_unix(fichier);
        if (stat(cible, &st) != 0) {
            free(cible);
            return SE_ERR_FNF;
        }
        executable = S_ISREG(st.st_mode) && (st.st_mode & S_IXUSR);
    }
    if (!executable && !xdg_open(programme, sizeof programme)) {
        free(cible);
        return SE_ERR_NOASSOC;
    }
    dir = dossier && *dossier ? chemin_unix(dossier) : NULL;
    p = fork();
    if (p == 0) {
        /* Double fork : le programme lancé n'attend personne. */
        if (fork() == 0) {
            if (dir)
                (void)chdir(dir);
            if (executable)
                /* Un programme : sa ligne de paramètres est découpée comme par Windows. */
                execl("/bin/sh", "sh", "-c", "exec \"$0\" $1", cible, parametres ? parametres : "", (char *)NULL);
            else
                execl(programme, programme, cible, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    if (p > 0)
        waitpid(p, NULL, 0);
    free(cible), free(dir);
    return p > 0 ? SE_SUCCES : 0;
}

/* Le programme qui ouvre le fichier : xdg-open pour tout document existant. */
int FindExecutableA(const char *fichier, const char *dossier, char *resultat)
{
    char *chemin, programme[4096];
    struct stat st;
    int r;
    (void)dossier;
    if (!fichier)
        return SE_ERR_FNF;
    chemin = chemin_unix(fichier);
    r = stat(chemin, &st) != 0 ? SE_ERR_FNF : !xdg_open(programme, sizeof programme) ? SE_ERR_NOASSOC : SE_SUCCES;
    free(chemin);
    if (r == SE_SUCCES)
        copier_chaine(resultat, 260, programme);
    return r;
}

#define CSIDL_APPDATA 26
#define CSIDL_LOCAL_APPDATA 28

int SHGetSpecialFolderPathA(int fenetre, char *chemin, int dossier, int creer)
{
    const char *home = getenv("HOME") ? getenv("HOME") : "/tmp", *xdg;
    char d[4096];
    (void)fenetre;
    if (dossier == CSIDL_LOCAL_APPDATA)
        xdg = getenv("XDG_DATA_HOME"), snprintf(d, sizeof d, xdg && *xdg ? "%s" : "%s/.local/share", xdg && *xdg ? xdg : home);
    else if (dossier == CSIDL_APPDATA)
        xdg = getenv("XDG_CONFIG_HOME"), snprintf(d, sizeof d, xdg && *xdg ? "%s" : "%s/.config", xdg && *xdg ? xdg : home);
    else
        return 0;
    if (creer)
        mkdir(d, 0755);
    copier_chaine(chemin, 260, d);
    return 1;
}
