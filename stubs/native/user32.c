/* Stand-in de user32.dll : les fenêtres natives de Windows que le code cherche n'existent pas
 * ici (celles de Windows Forms sous Mono ne passent pas par user32) ; aucune n'est trouvée. */

int FindWindowA(const char *classe, const char *titre) { (void)classe, (void)titre; return 0; }

int ShowWindow(int fenetre, int etat) { (void)fenetre, (void)etat; return 0; }

void *GetForegroundWindow(void) { return 0; }

int GetWindowThreadProcessId(void *fenetre, int *processus)
{
    (void)fenetre;
    if (processus)
        *processus = 0;
    return 0;
}
