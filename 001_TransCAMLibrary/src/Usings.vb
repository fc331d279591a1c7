' Imports data, compatibility, mail, web and imaging namespaces for this file; the Usings class
' declares no members.
Imports System.Data.Odbc
Imports Microsoft.VisualBasic.Compatibility
Imports DBCommandList.DBaseActionList

Imports TransCAM_Library.frmMessageBox
Imports System.ServiceModel
Imports Microsoft.VisualBasic.Strings
Imports System.Web
Imports OpenPop.Pop3
Imports OpenPop.Mime
Imports System.Drawing.Imaging

Class Usings
End Class
