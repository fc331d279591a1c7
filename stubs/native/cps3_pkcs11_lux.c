/* Stand-in de libcps3_pkcs11_lux.so, le module PKCS#11 de la carte CPS (Cryptoki de 003, sur
 * Pkcs11Interop), pour TransCAM sous Mono. La carte et son lecteur sont un appareil : ici, un seul
 * lecteur, nommé « CPS » comme la ressource du lecteur CPS des réglages (tcsoin.ini, rescps), tient
 * la carte de cps.txt quand ce fichier est dans le dossier des cartes (dossier_cartes(), voir
 * commun.c). La carte porte, sous les libellés que le code cherche, le certificat de signature
 * (cps-certificat.pem, « Certificat de Signature CPS ») et sa clé privée RSA (cps-cle.pem,
 * « CPS_PRIV_SIG »), que seule la session ouverte par le code porteur (code= de cps.txt) voit, et le
 * même certificat comme certificat d'authentification (« Certificat d'Authentification CPS », que le
 * DMP cherche) ; la
 * clé signe pour de bon (CKM_SHA256_RSA_PKCS, avec libcrypto d'OpenSSL). Le code porteur est vérifié
 * par le code de fisisv32.c (compilé avec celui-ci) : c'est la même carte. Seules les fonctions que
 * le code appelle sont là ; les autres répondent CKR_FUNCTION_NOT_SUPPORTED. */
#include "commun.h"
#include "fisisv32.h"

#include <p11-kit/pkcs11.h>

#include <openssl/evp.h>
#include <openssl/pem.h>
#include <openssl/x509.h>
#include <stdio.h>
#include <string.h>

#define SLOT 1
#define NB_SESSIONS 16
#define CERTIFICAT 1 /* poignées des objets de la carte */
#define CLE 2
#define CERTIFICAT_AUTH 3 /* le certificat d'authentification (le même certificat, la carte n'en a qu'un) */
#define LIBELLE_CERTIFICAT "Certificat de Signature CPS"
#define LIBELLE_CLE "CPS_PRIV_SIG"
#define LIBELLE_CERTIFICAT_AUTH "Certificat d'Authentification CPS"

static int initialise, connecte;
static struct {
    int ouverte, rw, recherche, trouves[3], nb_trouves, signature;
} sessions[NB_SESSIONS + 1];
static unsigned char *certificat; /* DER */
static int lg_certificat;
static EVP_PKEY *cle;
static CK_OBJECT_CLASS classes[] = {0, CKO_CERTIFICATE, CKO_PRIVATE_KEY, CKO_CERTIFICATE};

/* Un champ de texte PKCS#11 : complété d'espaces, sans NUL. */
static void remplir(unsigned char *champ, size_t lg, const char *texte)
{
    size_t n = strlen(texte);
    memset(champ, ' ', lg);
    memcpy(champ, texte, n < lg ? n : lg);
}

static int carte_presente(void)
{
    char chemin[4096];
    snprintf(chemin, sizeof chemin, "%s/cps.txt", dossier_cartes());
    FILE *f = fopen(chemin, "r");
    if (f)
        fclose(f);
    return f != NULL;
}

/* La session est ouverte par le code porteur tant que la carte le reste : un mauvais code donné
 * ensuite à la carte, même par le lecteur SESAM-Vitale, la referme (verifier_cps). */
static int ouverte_par_le_code(void)
{
    return connecte && verifier_cps(NULL) == 0;
}

/* Carte retirée : ses sessions sont fermées. */
static CK_RV verifier_session(CK_SESSION_HANDLE h)
{
    if (!initialise)
        return CKR_CRYPTOKI_NOT_INITIALIZED;
    if (h < 1 || h > NB_SESSIONS || !sessions[h].ouverte)
        return CKR_SESSION_HANDLE_INVALID;
    if (!carte_presente()) {
        memset(sessions, 0, sizeof sessions);
        connecte = 0;
        return CKR_DEVICE_REMOVED;
    }
    return CKR_OK;
}

static FILE *ouvrir(const char *nom)
{
    char chemin[4096];
    snprintf(chemin, sizeof chemin, "%s/%s", dossier_cartes(), nom);
    return fopen(chemin, "r");
}

/* Lit le certificat et la clé de la carte présente. */
static void charger_carte(void)
{
    FILE *f;
    X509 *x = NULL;
    OPENSSL_free(certificat);
    certificat = NULL;
    lg_certificat = 0;
    EVP_PKEY_free(cle);
    cle = NULL;
    if ((f = ouvrir("cps-certificat.pem"))) {
        x = PEM_read_X509(f, NULL, NULL, NULL);
        fclose(f);
    }
    if (x) {
        lg_certificat = i2d_X509(x, &certificat);
        X509_free(x);
    }
    if ((f = ouvrir("cps-cle.pem"))) {
        cle = PEM_read_PrivateKey(f, NULL, NULL, NULL);
        fclose(f);
    }
}

CK_RV C_Initialize(CK_VOID_PTR args)
{
    (void)args;
    if (initialise)
        return CKR_CRYPTOKI_ALREADY_INITIALIZED;
    initialise = 1;
    return CKR_OK;
}

CK_RV C_Finalize(CK_VOID_PTR reserve)
{
    (void)reserve;
    if (!initialise)
        return CKR_CRYPTOKI_NOT_INITIALIZED;
    memset(sessions, 0, sizeof sessions);
    initialise = connecte = 0;
    return CKR_OK;
}

CK_RV C_GetInfo(CK_INFO_PTR info)
{
    memset(info, 0, sizeof *info);
    info->cryptokiVersion.major = 2;
    info->cryptokiVersion.minor = 40;
    remplir(info->manufacturerID, sizeof info->manufacturerID, "TransCAM stubs/native");
    remplir(info->libraryDescription, sizeof info->libraryDescription, "Carte CPS (stand-in)");
    info->libraryVersion.major = 1;
    return CKR_OK;
}

CK_RV C_GetSlotList(CK_BBOOL avec_carte, CK_SLOT_ID_PTR liste, CK_ULONG_PTR nb)
{
    CK_ULONG n = !avec_carte || carte_presente();
    if (!initialise)
        return CKR_CRYPTOKI_NOT_INITIALIZED;
    if (liste && *nb < n) {
        *nb = n;
        return CKR_BUFFER_TOO_SMALL;
    }
    if (liste && n)
        liste[0] = SLOT;
    *nb = n;
    return CKR_OK;
}

CK_RV C_GetSlotInfo(CK_SLOT_ID slot, CK_SLOT_INFO_PTR info)
{
    if (slot != SLOT)
        return CKR_SLOT_ID_INVALID;
    memset(info, 0, sizeof *info);
    remplir(info->slotDescription, sizeof info->slotDescription, "CPS");
    remplir(info->manufacturerID, sizeof info->manufacturerID, "TransCAM stubs/native");
    info->flags = CKF_REMOVABLE_DEVICE | CKF_HW_SLOT | (carte_presente() ? CKF_TOKEN_PRESENT : 0);
    return CKR_OK;
}

/* Libellé : nom et prénom du porteur (bloc 1 de cps.txt) ; n° de série : son n° d'identification. */
CK_RV C_GetTokenInfo(CK_SLOT_ID slot, CK_TOKEN_INFO_PTR info)
{
    char libelle[128] = "";
    if (slot != SLOT)
        return CKR_SLOT_ID_INVALID;
    if (!lire_fichier("cps.txt", NULL, 0))
        return CKR_TOKEN_NOT_PRESENT;
    memset(info, 0, sizeof *info);
    for (int i = 0; i < nb_blocs; i++)
        if (blocs[i].type == 1 && blocs[i].nb > 6) {
            snprintf(libelle, sizeof libelle, "%s %s", blocs[i].champs[5], blocs[i].champs[6]);
            remplir(info->serialNumber, sizeof info->serialNumber, blocs[i].champs[2]);
        }
    remplir(info->label, sizeof info->label, libelle);
    remplir(info->manufacturerID, sizeof info->manufacturerID, "TransCAM stubs/native");
    remplir(info->model, sizeof info->model, "CPS");
    info->flags = CKF_LOGIN_REQUIRED | CKF_USER_PIN_INITIALIZED | CKF_TOKEN_INITIALIZED;
    info->ulMaxSessionCount = info->ulMaxRwSessionCount = NB_SESSIONS;
    info->ulMaxPinLen = 8;
    info->ulMinPinLen = 4;
    info->ulTotalPublicMemory = info->ulFreePublicMemory = CK_UNAVAILABLE_INFORMATION;
    info->ulTotalPrivateMemory = info->ulFreePrivateMemory = CK_UNAVAILABLE_INFORMATION;
    return CKR_OK;
}

CK_RV C_OpenSession(CK_SLOT_ID slot, CK_FLAGS drapeaux, CK_VOID_PTR application, CK_NOTIFY notification,
                    CK_SESSION_HANDLE_PTR session)
{
    (void)application, (void)notification;
    if (!initialise)
        return CKR_CRYPTOKI_NOT_INITIALIZED;
    if (slot != SLOT)
        return CKR_SLOT_ID_INVALID;
    if (!(drapeaux & CKF_SERIAL_SESSION))
        return CKR_SESSION_PARALLEL_NOT_SUPPORTED;
    if (!carte_presente())
        return CKR_TOKEN_NOT_PRESENT;
    for (CK_SESSION_HANDLE h = 1; h <= NB_SESSIONS; h++)
        if (!sessions[h].ouverte) {
            charger_carte();
            memset(&sessions[h], 0, sizeof sessions[h]);
            sessions[h].ouverte = 1;
            sessions[h].rw = (drapeaux & CKF_RW_SESSION) != 0;
            *session = h;
            return CKR_OK;
        }
    return CKR_SESSION_COUNT;
}

CK_RV C_CloseSession(CK_SESSION_HANDLE h)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    sessions[h].ouverte = 0;
    for (int i = 1; i <= NB_SESSIONS; i++)
        if (sessions[i].ouverte)
            return CKR_OK;
    connecte = 0; /* la dernière session fermée ferme la connexion */
    return CKR_OK;
}

CK_RV C_GetSessionInfo(CK_SESSION_HANDLE h, CK_SESSION_INFO_PTR info)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    info->slotID = SLOT;
    info->flags = CKF_SERIAL_SESSION | (sessions[h].rw ? CKF_RW_SESSION : 0);
    info->ulDeviceError = 0;
    if (ouverte_par_le_code())
        info->state = sessions[h].rw ? CKS_RW_USER_FUNCTIONS : CKS_RO_USER_FUNCTIONS;
    else
        info->state = sessions[h].rw ? CKS_RW_PUBLIC_SESSION : CKS_RO_PUBLIC_SESSION;
    return CKR_OK;
}

/* Le code porteur est celui de la carte, vérifié comme le lecteur le vérifie (verifier_cps). */
CK_RV C_Login(CK_SESSION_HANDLE h, CK_USER_TYPE utilisateur, CK_UTF8CHAR_PTR code, CK_ULONG lg)
{
    char saisi[64] = "";
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (utilisateur != CKU_USER)
        return CKR_USER_TYPE_INVALID;
    if (ouverte_par_le_code())
        return CKR_USER_ALREADY_LOGGED_IN;
    if (!code || lg == 0 || lg >= sizeof saisi)
        return CKR_PIN_INCORRECT;
    memcpy(saisi, code, lg);
    if (verifier_cps(saisi) != 0)
        return CKR_PIN_INCORRECT;
    connecte = 1;
    return CKR_OK;
}

CK_RV C_Logout(CK_SESSION_HANDLE h)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (!ouverte_par_le_code())
        return CKR_USER_NOT_LOGGED_IN;
    connecte = 0;
    return CKR_OK;
}

/* La valeur d'un attribut d'un objet ; rend 0 pour un attribut que l'objet n'a pas, -1 pour la
 * valeur de la clé privée, qui ne sort pas de la carte. */
static int attribut(CK_OBJECT_HANDLE objet, CK_ATTRIBUTE_TYPE type, const void **valeur, CK_ULONG *lg)
{
    static const CK_BBOOL vrai = CK_TRUE, faux = CK_FALSE;
    static const CK_CERTIFICATE_TYPE x509 = CKC_X_509;
    static const CK_KEY_TYPE rsa = CKK_RSA;
    const char *libelle = objet == CERTIFICAT ? LIBELLE_CERTIFICAT : objet == CLE ? LIBELLE_CLE : LIBELLE_CERTIFICAT_AUTH;
    switch (type) {
    case CKA_CLASS:
        *valeur = &classes[objet], *lg = sizeof classes[objet];
        return 1;
    case CKA_LABEL:
        *valeur = libelle, *lg = strlen(libelle);
        return 1;
    case CKA_ID:
        *valeur = "1", *lg = 1;
        return 1;
    case CKA_TOKEN:
        *valeur = &vrai, *lg = sizeof vrai;
        return 1;
    case CKA_PRIVATE:
        *valeur = objet == CLE ? &vrai : &faux, *lg = sizeof vrai;
        return 1;
    case CKA_VALUE:
        if (objet == CLE)
            return -1;
        *valeur = certificat, *lg = lg_certificat;
        return 1;
    case CKA_CERTIFICATE_TYPE:
        *valeur = &x509, *lg = sizeof x509;
        return objet != CLE;
    case CKA_KEY_TYPE:
        *valeur = &rsa, *lg = sizeof rsa;
        return objet == CLE;
    case CKA_SIGN:
        *valeur = &vrai, *lg = sizeof vrai;
        return objet == CLE;
    }
    return 0;
}

/* Les objets de la carte que la session voit : la clé privée après le code porteur. */
static int visible(CK_OBJECT_HANDLE objet)
{
    return ((objet == CERTIFICAT || objet == CERTIFICAT_AUTH) && certificat) || (objet == CLE && cle && ouverte_par_le_code());
}

CK_RV C_GetAttributeValue(CK_SESSION_HANDLE h, CK_OBJECT_HANDLE objet, CK_ATTRIBUTE_PTR modele, CK_ULONG nb)
{
    CK_RV r = verifier_session(h), res = CKR_OK;
    if (r != CKR_OK)
        return r;
    if (!visible(objet))
        return CKR_OBJECT_HANDLE_INVALID;
    for (CK_ULONG i = 0; i < nb; i++) {
        const void *valeur;
        CK_ULONG lg;
        int a = attribut(objet, modele[i].type, &valeur, &lg);
        if (a <= 0) {
            res = a < 0 ? CKR_ATTRIBUTE_SENSITIVE : CKR_ATTRIBUTE_TYPE_INVALID;
            modele[i].ulValueLen = CK_UNAVAILABLE_INFORMATION;
        } else if (modele[i].pValue && modele[i].ulValueLen < lg) {
            res = CKR_BUFFER_TOO_SMALL;
            modele[i].ulValueLen = CK_UNAVAILABLE_INFORMATION;
        } else {
            if (modele[i].pValue)
                memcpy(modele[i].pValue, valeur, lg);
            modele[i].ulValueLen = lg;
        }
    }
    return res;
}

CK_RV C_FindObjectsInit(CK_SESSION_HANDLE h, CK_ATTRIBUTE_PTR modele, CK_ULONG nb)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (sessions[h].recherche)
        return CKR_OPERATION_ACTIVE;
    sessions[h].recherche = 1;
    sessions[h].nb_trouves = 0;
    for (CK_OBJECT_HANDLE objet = CERTIFICAT; objet <= CERTIFICAT_AUTH; objet++) {
        int retenu = visible(objet);
        for (CK_ULONG i = 0; retenu && i < nb; i++) {
            const void *valeur;
            CK_ULONG lg;
            retenu = attribut(objet, modele[i].type, &valeur, &lg) > 0 && lg == modele[i].ulValueLen &&
                     memcmp(valeur, modele[i].pValue, lg) == 0;
        }
        if (retenu)
            sessions[h].trouves[sessions[h].nb_trouves++] = objet;
    }
    return CKR_OK;
}

CK_RV C_FindObjects(CK_SESSION_HANDLE h, CK_OBJECT_HANDLE_PTR objets, CK_ULONG max, CK_ULONG_PTR nb)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (!sessions[h].recherche)
        return CKR_OPERATION_NOT_INITIALIZED;
    *nb = 0;
    while (*nb < max && sessions[h].nb_trouves > 0) {
        objets[(*nb)++] = sessions[h].trouves[0];
        sessions[h].nb_trouves--;
        memmove(sessions[h].trouves, sessions[h].trouves + 1, sessions[h].nb_trouves * sizeof sessions[h].trouves[0]);
    }
    return CKR_OK;
}

CK_RV C_FindObjectsFinal(CK_SESSION_HANDLE h)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (!sessions[h].recherche)
        return CKR_OPERATION_NOT_INITIALIZED;
    sessions[h].recherche = 0;
    return CKR_OK;
}

CK_RV C_SignInit(CK_SESSION_HANDLE h, CK_MECHANISM_PTR mecanisme, CK_OBJECT_HANDLE objet)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (!ouverte_par_le_code())
        return CKR_USER_NOT_LOGGED_IN;
    if (mecanisme->mechanism != CKM_SHA256_RSA_PKCS)
        return CKR_MECHANISM_INVALID;
    if (objet != CLE || !visible(objet))
        return CKR_KEY_HANDLE_INVALID;
    sessions[h].signature = 1;
    return CKR_OK;
}

/* Sans tampon, rend la taille de la signature et l'opération continue, comme PKCS#11 le veut. */
CK_RV C_Sign(CK_SESSION_HANDLE h, CK_BYTE_PTR donnees, CK_ULONG lg_donnees, CK_BYTE_PTR signature,
             CK_ULONG_PTR lg_signature)
{
    CK_RV r = verifier_session(h);
    if (r != CKR_OK)
        return r;
    if (!sessions[h].signature)
        return CKR_OPERATION_NOT_INITIALIZED;
    size_t lg = (size_t)EVP_PKEY_get_size(cle);
    if (!signature) {
        *lg_signature = lg;
        return CKR_OK;
    }
    if (*lg_signature < lg) {
        *lg_signature = lg;
        return CKR_BUFFER_TOO_SMALL;
    }
    sessions[h].signature = 0;
    EVP_MD_CTX *ctx = EVP_MD_CTX_new();
    int ok = EVP_DigestSignInit(ctx, NULL, EVP_sha256(), NULL, cle) == 1 &&
             EVP_DigestSign(ctx, signature, &lg, donnees, lg_donnees) == 1;
    EVP_MD_CTX_free(ctx);
    *lg_signature = lg;
    return ok ? CKR_OK : CKR_FUNCTION_FAILED;
}

static CK_RV non_supportee(void) { return CKR_FUNCTION_NOT_SUPPORTED; }

CK_RV C_GetFunctionList(CK_FUNCTION_LIST_PTR_PTR liste);

static CK_FUNCTION_LIST fonctions = {
    .version = {2, 40},
    .C_Initialize = C_Initialize,
    .C_Finalize = C_Finalize,
    .C_GetInfo = C_GetInfo,
    .C_GetFunctionList = C_GetFunctionList,
    .C_GetSlotList = C_GetSlotList,
    .C_GetSlotInfo = C_GetSlotInfo,
    .C_GetTokenInfo = C_GetTokenInfo,
    .C_OpenSession = C_OpenSession,
    .C_CloseSession = C_CloseSession,
    .C_GetSessionInfo = C_GetSessionInfo,
    .C_Login = C_Login,
    .C_Logout = C_Logout,
    .C_GetAttributeValue = C_GetAttributeValue,
    .C_FindObjectsInit = C_FindObjectsInit,
    .C_FindObjects = C_FindObjects,
    .C_FindObjectsFinal = C_FindObjectsFinal,
    .C_SignInit = C_SignInit,
    .C_Sign = C_Sign,
};

/* Les fonctions absentes de la liste y répondent CKR_FUNCTION_NOT_SUPPORTED. */
CK_RV C_GetFunctionList(CK_FUNCTION_LIST_PTR_PTR liste)
{
    void (**f)(void) = (void (**)(void))&fonctions.C_Initialize;
    for (size_t i = 0; i < (sizeof fonctions - offsetof(CK_FUNCTION_LIST, C_Initialize)) / sizeof *f; i++)
        if (!f[i])
            f[i] = (void (*)(void))non_supportee;
    *liste = &fonctions;
    return CKR_OK;
}
