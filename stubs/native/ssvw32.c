/* Stand-in de SSVW32.dll (l'API SESAM-Vitale et son lecteur de cartes, chargée par LoadLibrary et
 * GetProcAddress dans LordeRia.CDC120 de 003) pour TransCAM sous Mono. Le lecteur est un appareil :
 * les cartes sont lues dans les mêmes fichiers que le stand-in de FISISV32.DLL, par son code
 * (fisisv32.c, compilé avec celui-ci). Les groupes sont rendus dans une zone mémoire que le code C#
 * découpe (LordeRia.Databloc) : le numéro du groupe sur deux octets, sa longueur, puis chaque champ,
 * sa longueur et ses octets ; une longueur de moins de 128 tient un octet, une plus longue
 * 0x80 + n suivi de n octets. La zone est rendue par SSV_LibererZoneMem. */
#include "fisisv32.h"

#include <stdlib.h>
#include <string.h>

static size_t ecrire_longueur(unsigned char *z, size_t l)
{
    unsigned char o[sizeof l];
    size_t n = 0;
    if (l < 0x80) {
        if (z)
            z[0] = (unsigned char)l;
        return 1;
    }
    for (; l; l >>= 8)
        o[n++] = l & 0xFF;
    if (z) {
        z[0] = 0x80 | n;
        for (size_t i = 0; i < n; i++)
            z[1 + i] = o[n - 1 - i];
    }
    return 1 + n;
}

/* Les blocs lus, en zone de groupes ; z à NULL ne fait que compter. */
static size_t ecrire_groupes(unsigned char *z)
{
    size_t p = 0;
    for (int i = 0; i < nb_blocs; i++) {
        size_t contenu = 0;
        for (int j = 0; j < blocs[i].nb; j++) {
            size_t l = strlen(blocs[i].champs[j]);
            contenu += ecrire_longueur(NULL, l) + l;
        }
        if (z) {
            z[p] = (blocs[i].type >> 8) & 0xFF;
            z[p + 1] = blocs[i].type & 0xFF;
        }
        p += 2;
        p += ecrire_longueur(z ? z + p : NULL, contenu);
        for (int j = 0; j < blocs[i].nb; j++) {
            size_t l = strlen(blocs[i].champs[j]);
            p += ecrire_longueur(z ? z + p : NULL, l);
            if (z)
                memcpy(z + p, blocs[i].champs[j], l);
            p += l;
        }
    }
    return p;
}

static void rendre_zone(void **zone, unsigned int *taille)
{
    *taille = (unsigned int)ecrire_groupes(NULL);
    *zone = malloc(*taille ? *taille : 1);
    ecrire_groupes(*zone);
}

unsigned short SSV_InitLIB2(const char *sesam_ini)
{
    (void)sesam_ini;
    return 0;
}

unsigned short SSV_TermLIB(void) { return 0; }

unsigned short SSV_LireCartePS(const char *lecteur_cps, const char *lecteur_vitale,
                               const char *code_porteur, void **zone, unsigned int *taille)
{
    (void)lecteur_cps, (void)lecteur_vitale;
    int r = verifier_cps(code_porteur);
    if (r)
        return (unsigned short)r;
    rendre_zone(zone, taille);
    return 0;
}

void SSV_LibererZoneMem(void *zone) { free(zone); }
