' Globals shared by the program's modules; loadnewdoc in Strfse resets modifcomboprescripteur to
' False when a new sheet starts.
Imports System.Xml.Serialization
Imports InterfaceSSV.SSV
Imports System.ServiceModel
Module Declarat
    Public originetp As String 'pourcentage de ticket modérateur
    Public modifcomboprescripteur As Boolean
End Module
