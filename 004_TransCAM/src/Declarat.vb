Imports System.Xml.Serialization
Imports InterfaceSSV.SSV
Imports System.ServiceModel
Module Declarat
    Public originetp As String 'pourcentage de ticket modérateur
End Module
