' Lists windows through the native fisuti32 library and parses the separator-delimited reply into
' class and caption pairs in fu32_TabTaskList, from index 1. fu32_TaskList returns the pair count,
' or 0 if the call fails or no separator appears.
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Module fisuti32DLL
    Declare Function fisuti32_VersionNumber Lib "fisuti32.DLL" () As Integer
    Declare Function fisuti32_ListeFenetres Lib "fisuti32.DLL" (ByVal pbuf As String, ByVal lbuf As Integer, ByVal lWithCaptionOnly As Integer, ByVal lAppOnly As Integer) As Integer
    Declare Function fisuti32_DateDePaques Lib "fisuti32.DLL" (ByVal pDateSur10 As String) As Integer
    Structure fu32_TypeTaskList
        Dim pAppCaption As String
        Dim pAppClass As String
    End Structure
    Public fu32_TabTaskList() As fu32_TypeTaskList
    Const FU32_SEPAR As String = "<#F>"
    Function fu32_TaskList() As Integer
        Dim lRes As Integer
        Dim Tache As New FixedLengthString(60000)
        Dim i As Short
        Dim Position As Integer
        Dim NextPos As Integer
        Dim IsClass As Boolean
        ' Both -1 flags go to the caption-only and application-only parameters, and the DLL writes
        ' into the fixed 60000-character buffer.
        lRes = fisuti32_ListeFenetres(Tache.Value, 60000, -1, -1)
        If lRes < 0 Then
            fu32_TaskList = 0
            Exit Function
        End If
        ReDim fu32_TabTaskList(0)
        i = 1
        IsClass = False
        Position = InStr(Tache.Value, FU32_SEPAR)
        If Position = 0 Then
            fu32_TaskList = 0
            Exit Function
        End If
        Do While True
            ' A field is read only when another separator follows it, so text after the last
            ' separator is ignored.
            NextPos = InStr(Position + Len(FU32_SEPAR), Tache.Value, FU32_SEPAR)
            If NextPos = 0 Then Exit Do
            ReDim Preserve fu32_TabTaskList(i)
            ' Fields alternate between class and caption. For example, "<#F>A<#F>B<#F>" puts class
            ' A and caption B in entry 1, leaves i at 2 and returns 1.
            If IsClass = False Then
                fu32_TabTaskList(i).pAppClass = Mid(Tache.Value, Position + Len(FU32_SEPAR), NextPos - (Position + Len(FU32_SEPAR)))
                IsClass = True
            Else
                fu32_TabTaskList(i).pAppCaption = Mid(Tache.Value, Position + Len(FU32_SEPAR), NextPos - (Position + Len(FU32_SEPAR)))
                IsClass = False
                i = i + 1
            End If
            Position = NextPos
        Loop
        ' Index 0 holds a French message giving the filled range, not a window.
        fu32_TabTaskList(0).pAppClass = "La liste des taches a été chargée de fu32_TabTaskList(1) à fu32_TabTaskList(" & i - 1 & ")"
        fu32_TabTaskList(0).pAppCaption = fu32_TabTaskList(0).pAppClass
        fu32_TaskList = i - 1
    End Function
End Module
