Namespace fr.annuaireamc.ws
End Namespace
