/* Stand-in de Flic32c.DLL, le contrôle de licence : il refuse toujours (résultat négatif, jamais
 * 0), quel que soit le produit ou le module demandé. Le mode de démonstration du programme reste
 * ce qu'il est. */

int Flic32c_VerifLicence(int produit, int module, int demander, int premiere_execution_seulement)
{
    (void)produit, (void)module, (void)demander, (void)premiere_execution_seulement;
    return -1;
}
