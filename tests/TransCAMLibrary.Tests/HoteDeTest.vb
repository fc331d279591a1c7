Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports TransCAM_Library

' The host side of the library, which the program implements on its care sheet: here each call
' is noted by name and answers its type's default.
Public Class HoteDeTest
    Inherits RealProxy

    Public ReadOnly Appels As New List(Of String)

    Public Sub New()
        MyBase.New(GetType(Formsoin_interface))
    End Sub

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim appel = CType(msg, IMethodCallMessage)
        Appels.Add(appel.MethodName)
        Dim retour = CType(appel.MethodBase, Reflection.MethodInfo).ReturnType
        Return New ReturnMessage(If(retour.IsValueType AndAlso retour IsNot GetType(Void), Activator.CreateInstance(retour), Nothing),
                                 Nothing, 0, appel.LogicalCallContext, appel)
    End Function
End Class
