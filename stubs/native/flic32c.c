/* Stand-in de Flic32c.DLL, le contrôle de licence : il refuse toujours (résultat négatif, jamais
 * 0), quel que soit le produit ou le module demandé. Le mode de démonstration du programme reste
 * ce qu'il est. */

int Flic32c_VerifLicence(int produit, int module, int demander, int premiere_execution_seulement)
{
    (void)produit, (void)module, (void)demander, (void)premiere_execution_seulement;
    return -1;
}

/* Le numéro de série de la licence : il n'y en a pas. Le tampon reste tel que l'appelant l'a
 * rempli (des espaces) et le résultat est négatif. */
int Flic32c_GetSerialNumber(char *numero)
{
    (void)numero;
    return -1;
}
